// Stand-in for SQL Server Compact's SqlCeCommand: runs the programs' SQL CE statements through
// Mono.Data.Sqlite, after Rewrite has turned the forms SQLite lacks into its own.
using System;
using System.Data;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace System.Data.SqlServerCe
{
	public sealed class SqlCeCommand : IDisposable
	{
		private readonly SqlCeParameterCollection parameters = new SqlCeParameterCollection();
		private SqlCeDataReader reader;

		public SqlCeConnection Connection { get; set; }

		public CommandType CommandType { get; set; }

		public string CommandText { get; set; }

		// SQLite runs every statement in the transaction open on its connection, so this is only kept.
		public SqlCeTransaction Transaction { get; set; }

		public SqlCeParameterCollection Parameters
		{
			get { return parameters; }
		}

		// SQLite compiles a statement when it runs.
		public void Prepare()
		{
		}

		public int ExecuteNonQuery()
		{
			using (SqliteCommand command = Build())
				return SqlCeException.Run(() => command.ExecuteNonQuery());
		}

		public SqlCeDataReader ExecuteReader()
		{
			return ExecuteReader(CommandBehavior.Default);
		}

		public SqlCeDataReader ExecuteReader(CommandBehavior behavior)
		{
			// Closes the reader this command gave before: left open, it would keep SQLite's tables
			// locked against DROP TABLE.
			CloseReader();
			SqliteCommand command = Build();
			reader = new SqlCeDataReader(SqlCeException.Run(() => command.ExecuteReader(behavior)));
			return reader;
		}

		public void Dispose()
		{
			CloseReader();
		}

		private void CloseReader()
		{
			if (reader != null)
				reader.Close();
			reader = null;
		}

		internal SqliteCommand Build()
		{
			var command = new SqliteCommand(Rewrite(CommandText), Connection.Sqlite);
			foreach (SqlCeParameter parameter in parameters)
				command.Parameters.Add(parameter.ToSqlite());
			return command;
		}

		// The SQL CE forms the programs write that SQLite reads otherwise or not at all.
		internal static string Rewrite(string sql)
		{
			const RegexOptions Options = RegexOptions.IgnoreCase | RegexOptions.Singleline;
			sql = Regex.Replace(sql, @"^\s*INSERT\s+(?!INTO\b)", "INSERT INTO ", Options);
			sql = Regex.Replace(sql, @"^\s*DELETE\s+(?!FROM\b)", "DELETE FROM ", Options);
			// SQL CE takes a bare ORDER BY name as the select list's column (Broj_Pak for
			// D.Broj_Pak); SQLite looks in the joined tables and finds it in both.
			Match select = Regex.Match(sql, @"^\s*SELECT\s(.*?)\sFROM\s.*\sORDER\s+BY\s", Options);
			if (!select.Success)
				return sql;
			string orderBy = Regex.Replace(sql.Substring(select.Length), @"(?<=^|,)(\s*)(\w+)(?=\s*(ASC|DESC)?\s*(,|$))", term =>
			{
				Match column = Regex.Match(select.Groups[1].Value, @"(\w+\.)" + term.Groups[2].Value + @"\s*(,|$)", Options);
				return column.Success ? term.Groups[1].Value + column.Groups[1].Value + term.Groups[2].Value : term.Value;
			}, Options);
			return sql.Substring(0, select.Length) + orderBy;
		}
	}
}
