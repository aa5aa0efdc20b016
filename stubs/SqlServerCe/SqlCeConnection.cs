// Stand-in for SQL Server Compact's SqlCeConnection and SqlCeTransaction: the .sdf file the
// programs name is an SQLite database, opened through Mono.Data.Sqlite.
using System;
using System.Data;
using System.Data.Common;
using System.IO;
using Mono.Data.Sqlite;

namespace System.Data.SqlServerCe
{
	public sealed class SqlCeConnection : IDisposable
	{
		private readonly string connectionString;

		internal SqliteConnection Sqlite;

		public SqlCeConnection(string connectionString)
		{
			this.connectionString = connectionString;
		}

		public ConnectionState State
		{
			get { return Sqlite == null ? ConnectionState.Closed : Sqlite.State; }
		}

		public void Open()
		{
			var builder = new SqliteConnectionStringBuilder { DataSource = FilePath(connectionString), FailIfMissing = true };
			var sqlite = new SqliteConnection(builder.ConnectionString);
			try
			{
				sqlite.Open();
				// SQLite reads the file only at the first statement; SQL CE finds a file that is no
				// database already at Open.
				using (var probe = new SqliteCommand("SELECT COUNT(*) FROM sqlite_master", sqlite))
					probe.ExecuteScalar();
			}
			catch (SqliteException e)
			{
				sqlite.Dispose();
				throw new SqlCeException(e);
			}
			Sqlite = sqlite;
		}

		public void Close()
		{
			if (Sqlite != null)
				Sqlite.Dispose();
			Sqlite = null;
		}

		public void Dispose()
		{
			Close();
		}

		public SqlCeTransaction BeginTransaction()
		{
			return new SqlCeTransaction(SqlCeException.Run(() => Sqlite.BeginTransaction()));
		}

		// "Data Source = \wmob\wMobMagDob.sdf": the native SQLite open does not see MONO_IOMAP, so
		// the backslashes become this system's separators.
		internal static string FilePath(string connectionString)
		{
			var builder = new DbConnectionStringBuilder { ConnectionString = connectionString };
			return ((string)builder["Data Source"]).Replace('\\', Path.DirectorySeparatorChar);
		}
	}

	public sealed class SqlCeTransaction
	{
		private readonly SqliteTransaction sqlite;

		internal SqlCeTransaction(SqliteTransaction sqlite)
		{
			this.sqlite = sqlite;
		}

		public void Commit()
		{
			SqlCeException.Run(() => sqlite.Commit());
		}

		public void Rollback()
		{
			SqlCeException.Run(() => sqlite.Rollback());
		}
	}
}
