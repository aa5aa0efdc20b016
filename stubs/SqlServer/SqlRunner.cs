// Stand-in for the central SQL Server's statements and stored procedures: they run on an SQLite
// database through Mono.Data.Sqlite, one SqlRunner (one SQLite connection) for each client connection.
//
// The programs' plain statements (SQL batches and sp_executesql) run as they are sent: the T-SQL they
// use is also SQLite SQL, so nothing is translated.
//
// A stored procedure is one file procs/<name>.sql (the name matched without regard to case, a "dbo."
// before it ignored), written in SQLite SQL:
// - Its statements (split at ";", "--" comments left out) run in order. Every @Name in a statement is
//   bound to the value the caller passed under that name (without regard to case); a name the caller
//   did not pass is NULL, so an optional parameter defaults to NULL (another default:
//   SELECT COALESCE(@Name, 5) AS "@Name").
// - A SELECT whose columns are all named "@...", as in SELECT MAX(Broj) + 1 AS "@Broj" FROM LPopis,
//   sets those names from its first row (with no row they keep their values). Later statements see
//   the new values, and the caller's OUTPUT and INPUT/OUTPUT parameters get them back.
//   "@RETURN_VALUE" is the procedure's return value (0 when never set).
// - Every other SELECT gives a result set, in order.
// - There is no IF and no RETURN: a statement that may not always run says so in its WHERE.
// - A failing statement ends the procedure; its message reaches the caller as SqlException.
// Values are bound as SQLite keeps them: dates as text "yyyy-MM-dd HH:mm:ss", decimals as REAL.
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace SqlServer
{
	// What one statement gave: a result set (Names set) or the count of rows it changed.
	public class Result
	{
		public string[] Names;
		public string[] DeclaredTypes;
		public Type[] Types;
		public List<object[]> Rows = new List<object[]>();
		public int Count;
	}

	public class SqlRunner : IDisposable
	{
		private static readonly Regex ParameterName = new Regex(@"@\w+");
		private readonly SqliteConnection db;
		private readonly string procedureFolder;

		public SqlRunner(string databaseFile, string procedureFolder)
		{
			db = new SqliteConnection("Data Source=" + databaseFile + ";Default Timeout=30");
			db.Open();
			this.procedureFolder = procedureFolder;
		}

		// Makes the database file from the given SQL files (the schema, then its data).
		public static void Create(string databaseFile, params string[] sqlFiles)
		{
			using (SqlRunner runner = new SqlRunner(databaseFile, null))
				foreach (string file in sqlFiles)
					runner.Execute(File.ReadAllText(file));
		}

		public void Execute(string sql)
		{
			using (SqliteCommand command = new SqliteCommand(sql, db))
				command.ExecuteNonQuery();
		}

		public void RunProcedure(string name, Dictionary<string, object> values, List<Result> results)
		{
			name = name.Substring(name.LastIndexOf('.') + 1).Trim('[', ']');
			foreach (string file in Directory.GetFiles(procedureFolder, "*.sql"))
				if (string.Equals(Path.GetFileNameWithoutExtension(file), name, StringComparison.OrdinalIgnoreCase))
				{
					Run(File.ReadAllText(file), values, results);
					return;
				}
			throw new InvalidOperationException("Could not find stored procedure '" + name + "'.");
		}

		public void Run(string sql, Dictionary<string, object> values, List<Result> results)
		{
			foreach (string statement in Split(sql))
				using (SqliteCommand command = new SqliteCommand(statement, db))
				{
					foreach (Match name in ParameterName.Matches(statement))
						if (!command.Parameters.Contains(name.Value))
							command.Parameters.AddWithValue(name.Value, ToSqlite(values.ContainsKey(name.Value) ? values[name.Value] : null));
					using (SqliteDataReader reader = command.ExecuteReader())
						Read(reader, values, results);
				}
		}

		private static void Read(SqliteDataReader reader, Dictionary<string, object> values, List<Result> results)
		{
			Result result = new Result { Count = reader.RecordsAffected };
			if (reader.FieldCount == 0)
			{
				results.Add(result);
				return;
			}
			int columns = reader.FieldCount;
			bool assigns = true;
			result.Names = new string[columns];
			result.DeclaredTypes = new string[columns];
			result.Types = new Type[columns];
			for (int i = 0; i < columns; i++)
			{
				result.Names[i] = reader.GetName(i);
				result.DeclaredTypes[i] = reader.GetDataTypeName(i);
				// "integer" (an INTEGER PRIMARY KEY, SQLite's form of an identity column) goes out as int.
				if (result.DeclaredTypes[i] != "")
					result.Types[i] = string.Equals(result.DeclaredTypes[i], "integer", StringComparison.OrdinalIgnoreCase) ? typeof(int) : reader.GetFieldType(i);
				assigns &= result.Names[i].StartsWith("@");
			}
			while (reader.Read())
			{
				object[] row = new object[columns];
				for (int i = 0; i < columns; i++)
					row[i] = reader.IsDBNull(i) ? null : reader.GetValue(i);
				if (assigns)
				{
					for (int i = 0; i < columns; i++)
						values[result.Names[i]] = row[i];
					return;
				}
				result.Rows.Add(row);
			}
			if (assigns)
				return;
			for (int i = 0; i < columns; i++)
				if (result.Types[i] == null)
					result.Types[i] = TypeOfValues(result.Rows, i);
			results.Add(result);
		}

		// The type of a column SQLite has no declared type for (an expression): that of its values.
		private static Type TypeOfValues(List<object[]> rows, int column)
		{
			Type type = null;
			bool big = false;
			foreach (object[] row in rows)
				if (row[column] is string || type == typeof(string))
					type = typeof(string);
				else if (row[column] is double || type == typeof(double))
					type = typeof(double);
				else if (row[column] is long)
				{
					type = typeof(long);
					big |= Math.Abs((long)row[column]) > int.MaxValue;
				}
			return type == typeof(long) && !big ? typeof(int) : type ?? typeof(string);
		}

		private static object ToSqlite(object value)
		{
			if (value == null)
				return DBNull.Value;
			if (value is DateTime)
				return ((DateTime)value).ToString("yyyy-MM-dd HH:mm:ss");
			if (value is decimal)
				return (double)(decimal)value;
			if (value is bool)
				return (bool)value ? 1 : 0;
			return value;
		}

		// The statements of a batch or procedure file: split at ";" outside quotes, "--" comments left out.
		private static List<string> Split(string sql)
		{
			List<string> statements = new List<string>();
			StringBuilder statement = new StringBuilder();
			for (int i = 0; i <= sql.Length; i++)
			{
				char c = i < sql.Length ? sql[i] : ';';
				if (c == '\'' || c == '"' || c == '[')
				{
					int end = sql.IndexOf(c == '[' ? ']' : c, i + 1);
					end = end < 0 ? sql.Length - 1 : end;
					statement.Append(sql, i, end - i + 1);
					i = end;
				}
				else if (c == '-' && i + 1 < sql.Length && sql[i + 1] == '-')
				{
					int end = sql.IndexOf('\n', i);
					i = (end < 0 ? sql.Length : end) - 1;
				}
				else if (c == ';')
				{
					if (statement.ToString().Trim() != "")
						statements.Add(statement.ToString().Trim());
					statement.Length = 0;
				}
				else
					statement.Append(c);
			}
			return statements;
		}

		public void Dispose()
		{
			db.Dispose();
		}
	}
}
