// Stand-in for SQL Server Compact's SqlCeEngine: Compact is SQLite's VACUUM INTO the new file.
using System;
using Mono.Data.Sqlite;

namespace System.Data.SqlServerCe
{
	/// <summary>
	/// Compact needs a destination Data Source here, while SQL CE compacts in place without one.
	/// </summary>
	public sealed class SqlCeEngine : IDisposable
	{
		private readonly string connectionString;

		public SqlCeEngine(string connectionString)
		{
			this.connectionString = connectionString;
		}

		public void Compact(string destinationConnectionString)
		{
			var builder = new SqliteConnectionStringBuilder { DataSource = SqlCeConnection.FilePath(connectionString), FailIfMissing = true };
			using (var sqlite = new SqliteConnection(builder.ConnectionString))
			using (var vacuum = new SqliteCommand("VACUUM INTO ?", sqlite))
			{
				vacuum.Parameters.Add(new SqliteParameter(null, SqlCeConnection.FilePath(destinationConnectionString)));
				SqlCeException.Run(() => { sqlite.Open(); vacuum.ExecuteNonQuery(); });
			}
		}

		public void Dispose()
		{
		}
	}
}
