// Stand-in for SQL Server Compact's SqlCeException, SqlCeError and SqlCeErrorCollection: each
// carries the SQLite error that Mono.Data.Sqlite raised.
using System;
using System.Collections;
using System.Data.Common;
using Mono.Data.Sqlite;

namespace System.Data.SqlServerCe
{
	/// <summary>
	/// NativeError holds SQLite's error code where SQL CE gives its own numbers, except 25017 for
	/// damaged files; every SqlCeError has a fixed HResult, Source SQLite and no error parameters.
	/// </summary>
	public sealed class SqlCeException : DbException
	{
		internal SqlCeException(SqliteException sqlite) : base(sqlite.Message)
		{
			// 25017 is SQL CE's number for a file that is damaged or no database at all.
			bool damaged = sqlite.ErrorCode == SQLiteErrorCode.NotADatabase || sqlite.ErrorCode == SQLiteErrorCode.Corrupt;
			NativeError = damaged ? 25017 : (int)sqlite.ErrorCode;
			Errors = new SqlCeErrorCollection(new SqlCeError(Message, NativeError));
		}

		public int NativeError { get; private set; }

		public SqlCeErrorCollection Errors { get; private set; }

		internal static void Run(Action work)
		{
			Run(() => { work(); return 0; });
		}

		internal static T Run<T>(Func<T> work)
		{
			try
			{
				return work();
			}
			catch (SqliteException e)
			{
				throw new SqlCeException(e);
			}
		}
	}

	public sealed class SqlCeError
	{
		internal SqlCeError(string message, int nativeError)
		{
			Message = message;
			NativeError = nativeError;
		}

		public int HResult { get { return unchecked((int)0x80004005); } }

		public string Message { get; private set; }

		public int NativeError { get; private set; }

		public string Source { get { return "SQLite"; } }

		public int[] NumericErrorParameters { get { return new int[0]; } }

		public string[] ErrorParameters { get { return new string[0]; } }
	}

	/// <summary>
	/// Only enumeration here, with no Count or indexer as in SQL CE's collection.
	/// </summary>
	public sealed class SqlCeErrorCollection : IEnumerable
	{
		private readonly SqlCeError[] errors;

		internal SqlCeErrorCollection(params SqlCeError[] errors)
		{
			this.errors = errors;
		}

		public IEnumerator GetEnumerator()
		{
			return errors.GetEnumerator();
		}
	}
}
