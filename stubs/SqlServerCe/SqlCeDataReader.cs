// Stand-in for SQL Server Compact's SqlCeDataReader: the rows of an SQLite reader, column values
// typed by the columns' declared types.
using Mono.Data.Sqlite;

namespace System.Data.SqlServerCe
{
	public sealed class SqlCeDataReader
	{
		private readonly SqliteDataReader sqlite;

		internal SqlCeDataReader(SqliteDataReader sqlite)
		{
			this.sqlite = sqlite;
		}

		public object this[int index]
		{
			get { return sqlite[index]; }
		}

		public object this[string name]
		{
			get { return sqlite[name]; }
		}

		public bool Read()
		{
			return SqlCeException.Run(() => sqlite.Read());
		}

		public bool IsClosed
		{
			get { return sqlite.IsClosed; }
		}

		public void Close()
		{
			sqlite.Close();
		}
	}
}
