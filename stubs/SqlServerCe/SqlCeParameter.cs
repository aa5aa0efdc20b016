// Stand-in for SQL Server Compact's SqlCeParameter and SqlCeParameterCollection: values are bound
// to the SQLite statement in the order added (for ?) or by name (for @Name).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using Mono.Data.Sqlite;

namespace System.Data.SqlServerCe
{
	public sealed class SqlCeParameter
	{
		private readonly string parameterName;

		// SQLite keeps the value's own type; the column's declared type converts it on storing.
		public SqlCeParameter(string parameterName, SqlDbType dbType)
		{
			this.parameterName = parameterName;
		}

		public SqlCeParameter(string parameterName, SqlDbType dbType, int size)
		{
			this.parameterName = parameterName;
			Size = size;
		}

		public SqlCeParameter(string parameterName, object value)
		{
			this.parameterName = parameterName;
			Value = value;
		}

		public int Size { get; set; }

		public object Value { get; set; }

		internal SqliteParameter ToSqlite()
		{
			object value = Value ?? DBNull.Value;
			// Dates are stored as the text Konv.VoSqlDat writes into SQL, so the two compare alike.
			if (value is DateTime)
				value = ((DateTime)value).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
			// Names only bind @Name placeholders; the others fill the ? placeholders in order.
			return new SqliteParameter(parameterName.StartsWith("@") ? parameterName : null, value);
		}
	}

	public sealed class SqlCeParameterCollection : IEnumerable
	{
		private readonly List<SqlCeParameter> parameters = new List<SqlCeParameter>();

		public SqlCeParameter this[int index]
		{
			get { return parameters[index]; }
		}

		public SqlCeParameter Add(SqlCeParameter value)
		{
			parameters.Add(value);
			return value;
		}

		public SqlCeParameter Add(string parameterName, SqlDbType dbType)
		{
			return Add(new SqlCeParameter(parameterName, dbType));
		}

		public SqlCeParameter Add(string parameterName, SqlDbType dbType, int size)
		{
			return Add(new SqlCeParameter(parameterName, dbType, size));
		}

		public SqlCeParameter Add(string parameterName, object value)
		{
			return Add(new SqlCeParameter(parameterName, value));
		}

		public SqlCeParameter AddWithValue(string parameterName, object value)
		{
			return Add(new SqlCeParameter(parameterName, value));
		}

		public void Clear()
		{
			parameters.Clear();
		}

		public IEnumerator GetEnumerator()
		{
			return parameters.GetEnumerator();
		}
	}
}
