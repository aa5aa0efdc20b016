// Stand-in for SQL Server Compact's SqlCeDataAdapter: fills through Mono.Data.Sqlite's adapter,
// which types the columns by their declared types.
using System.Data;
using Mono.Data.Sqlite;

namespace System.Data.SqlServerCe
{
	public sealed class SqlCeDataAdapter : IDisposable
	{
		public SqlCeCommand SelectCommand { get; set; }

		public int Fill(DataSet dataSet)
		{
			return SqlCeException.Run(() => new SqliteDataAdapter(SelectCommand.Build()).Fill(dataSet));
		}

		public int Fill(DataSet dataSet, string srcTable)
		{
			return SqlCeException.Run(() => new SqliteDataAdapter(SelectCommand.Build()).Fill(dataSet, srcTable));
		}

		public int Fill(DataTable dataTable)
		{
			return SqlCeException.Run(() => new SqliteDataAdapter(SelectCommand.Build()).Fill(dataTable));
		}

		// Each fill makes and drops its own SQLite adapter, so there is nothing to release.
		public void Dispose()
		{
		}
	}
}
