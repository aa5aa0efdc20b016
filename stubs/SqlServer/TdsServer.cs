// Stand-in for the central Microsoft SQL Server that 004 (UnvSQL.KonektirajSeServer) and 005
// (modPrv.PovrziSeSrv, pnlPrevzemiWeb, pnlVer) reach through System.Data.SqlClient: a TDS 7.4 server on
// 127.0.0.1 for Mono's SqlClient. It answers prelogin (no encryption), login (any user and password),
// SQL batches, RPC calls (sp_executesql and stored procedures, with output parameters and return value),
// transaction-manager requests (SqlConnection.BeginTransaction, Commit, Rollback) and attention; the SQL
// runs on SQLite through SqlRunner. Errors reach the client as SqlException.
// Usage: mono SqlServer.exe PORT DATABASE-FILE FOLDER
//   FOLDER holds schema.sql and data.sql, which make DATABASE-FILE when it does not exist, and procs/.
using System;
using System.Collections.Generic;
using System.Data.SqlTypes;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;

namespace SqlServer
{
	public static class TdsServer
	{
		public static void Main(string[] args)
		{
			int port = int.Parse(args[0]);
			string databaseFile = args[1], folder = args[2];
			if (!File.Exists(databaseFile))
				SqlRunner.Create(databaseFile, Path.Combine(folder, "schema.sql"), Path.Combine(folder, "data.sql"));
			TcpListener listener = new TcpListener(IPAddress.Loopback, port);
			listener.Start();
			Console.WriteLine("SqlServer stand-in ready on 127.0.0.1," + port);
			while (true)
			{
				TcpClient client = listener.AcceptTcpClient();
				Thread thread = new Thread(() => new Session(client, new SqlRunner(databaseFile, Path.Combine(folder, "procs"))).Run());
				thread.IsBackground = true;
				thread.Start();
			}
		}
	}

	// A TDS type: the token code with its length, precision, scale and collation.
	public class TdsType
	{
		public const byte Int = 0x26, Bit = 0x68, Float = 0x6D, DateTime = 0x6F, Decimal = 0x6A, Numeric = 0x6C,
			VarChar = 0xA7, Char = 0xAF, NVarChar = 0xE7, NChar = 0xEF;
		public byte Code;
		public int Length;
		public byte Precision, Scale;
		public byte[] Collation = Session.Collation;

		public TdsType(byte code, int length)
		{
			Code = code;
			Length = length;
		}

		// The type a result column goes out as, from its .NET type and its declared SQL type.
		public static TdsType Of(Type type, string declared)
		{
			if (type == typeof(int) || type == typeof(short) || type == typeof(long) || type == typeof(byte))
				return new TdsType(Int, type == typeof(int) ? 4 : type == typeof(short) ? 2 : type == typeof(long) ? 8 : 1);
			if (type == typeof(bool))
				return new TdsType(Bit, 1);
			if (type == typeof(double) || type == typeof(float))
				return new TdsType(Float, 8);
			if (type == typeof(System.DateTime))
				return new TdsType(DateTime, 8);
			if (type == typeof(decimal))
			{
				Match size = Regex.Match(declared, @"\((\d+)\s*,\s*(\d+)\)");
				return new TdsType(Decimal, 17) { Precision = size.Success ? byte.Parse(size.Groups[1].Value) : (byte)38, Scale = size.Success ? byte.Parse(size.Groups[2].Value) : (byte)10 };
			}
			return new TdsType(NVarChar, 8000);
		}

		public bool IsText { get { return Code >= VarChar; } }
		public Encoding Encoding { get { return Code == NVarChar || Code == NChar ? Encoding.Unicode : Session.Ansi; } }
	}

	public class Session
	{
		private const byte SqlBatch = 1, Rpc = 3, Reply = 4, Attention = 6, TransactionRequest = 14, Login = 16, Prelogin = 18;
		private const byte Done = 0xFD, DoneProcedure = 0xFE, DoneInProcedure = 0xFF;
		// SQL_Latin1_General_CP1_CI_AS, code page 1252: the programs keep their letters in 7-bit text.
		public static readonly byte[] Collation = { 0x09, 0x04, 0xD0, 0x00, 0x34 };
		public static readonly Encoding Ansi = Encoding.GetEncoding(1252);
		private static readonly System.DateTime Epoch = new System.DateTime(1900, 1, 1);
		private static long lastTransaction;
		private readonly TcpClient client;
		private readonly NetworkStream stream;
		private readonly SqlRunner runner;
		private long transaction;
		private MemoryStream reply;
		private BinaryWriter w;

		public Session(TcpClient client, SqlRunner runner)
		{
			this.client = client;
			this.runner = runner;
			stream = client.GetStream();
		}

		public void Run()
		{
			try
			{
				byte type, status;
				byte[] message;
				// Requests are read and answered one at a time on this thread, so an attention can
				// arrive only after the request it was meant to cancel has finished, and it is
				// merely acknowledged; SQL Server stops a batch that is still running.
				while ((message = Read(out type, out status)) != null)
				{
					reply = new MemoryStream();
					w = new BinaryWriter(reply);
					// A reset request here only rolls back an open transaction; SQL Server's reset
					// also clears the rest of the session state, such as SET options and temporary
					// tables.
					try
					{
						// A pooled connection taken again comes with "reset connection" on its first request.
						if ((status & 8) != 0 && transaction != 0)
							EndTransaction("ROLLBACK");
						if (type == Prelogin)
							// VERSION 11.0, ENCRYPTION not supported, INSTOPT, MARS off: option headers, then data.
							w.Write(new byte[] { 0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, 0xFF, 11, 0, 0, 0, 0, 0, 2, 0, 0 });
						else if (type == Login)
							LoginReply(message);
						else if (type == SqlBatch)
						{
							int headers = BitConverter.ToInt32(message, 0);
							RunSql(null, Encoding.Unicode.GetString(message, headers, message.Length - headers), new Dictionary<string, object>(), null);
						}
						else if (type == Rpc)
							RpcReply(message);
						else if (type == TransactionRequest)
							TransactionReply(message);
						else if (type == Attention)
							WriteDone(Done, 0x20, 0, 0);
						else
							throw new NotSupportedException("TDS message type " + type);
					}
					catch (Exception ex)
					{
						reply.SetLength(0);
						WriteError(ex.Message);
						WriteDone(Done, 2, 0, 0);
					}
					Send(reply.ToArray());
				}
			}
			catch (IOException)
			{
			}
			finally
			{
				runner.Dispose();
				client.Close();
			}
		}

		// One client message, its packets joined; null when the client has gone.
		private byte[] Read(out byte type, out byte status)
		{
			MemoryStream message = new MemoryStream();
			byte[] header = new byte[8];
			type = status = 0;
			do
			{
				if (!Fill(header))
					return null;
				type = header[0];
				status |= header[1];
				byte[] data = new byte[(header[2] << 8 | header[3]) - 8];
				if (!Fill(data))
					return null;
				message.Write(data, 0, data.Length);
			} while ((header[1] & 1) == 0);
			return message.ToArray();
		}

		private bool Fill(byte[] buffer)
		{
			for (int read = 0, count; read < buffer.Length; read += count)
				if ((count = stream.Read(buffer, read, buffer.Length - read)) <= 0)
					return false;
			return true;
		}

		// The reply in packets of at most 4096 bytes, the packet size the login sets.
		private void Send(byte[] data)
		{
			int at = 0;
			byte number = 1;
			do
			{
				int size = Math.Min(4088, data.Length - at);
				// Bytes 4 and 5, the SPID, stay zero in every packet; SQL Server puts the
				// session's id there.
				byte[] packet = new byte[size + 8];
				packet[0] = Reply;
				packet[1] = (byte)(at + size == data.Length ? 1 : 0);
				packet[2] = (byte)((size + 8) >> 8);
				packet[3] = (byte)(size + 8);
				packet[6] = number++;
				Buffer.BlockCopy(data, at, packet, 8, size);
				stream.Write(packet, 0, packet.Length);
				at += size;
			} while (at < data.Length);
		}

		private void LoginReply(byte[] login)
		{
			int at = BitConverter.ToUInt16(login, 68), length = BitConverter.ToUInt16(login, 70);
			// The old database is always given as master, and the new one is whatever name the
			// login carried, even an empty one; SQL Server would switch to the login's default
			// database instead.
			WriteEnvChange(1, Encoding.Unicode.GetString(login, at, length * 2), "master");
			WriteEnvChange(7, Collation, new byte[0]);
			WriteEnvChange(4, "4096", "4096");
			byte[] name = Encoding.Unicode.GetBytes("Microsoft SQL Server");
			w.Write((byte)0xAD);
			w.Write((ushort)(10 + name.Length));
			w.Write((byte)1);
			w.Write(new byte[] { 0x74, 0, 0, 4 });
			w.Write((byte)(name.Length / 2));
			w.Write(name);
			w.Write(new byte[] { 11, 0, 0, 0 });
			WriteDone(Done, 0, 0, 0);
		}

		private class Parameter
		{
			public string Name;
			public bool Output;
			public TdsType Type;
		}

		private void RpcReply(byte[] message)
		{
			BinaryReader r = new BinaryReader(new MemoryStream(message));
			r.ReadBytes(r.ReadInt32() - 4);
			int nameLength = r.ReadUInt16();
			string procedure = nameLength == 0xFFFF ? (r.ReadUInt16() == 10 ? "sp_executesql" : "") : ReadText(r, nameLength);
			r.ReadUInt16();
			Dictionary<string, object> values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);
			List<Parameter> parameters = new List<Parameter>();
			List<object> given = new List<object>();
			while (r.BaseStream.Position < message.Length)
			{
				Parameter parameter = new Parameter { Name = ReadText(r, r.ReadByte()), Output = (r.ReadByte() & 1) != 0, Type = ReadType(r) };
				object value = ReadValue(r, parameter.Type);
				parameters.Add(parameter);
				given.Add(value);
				values[parameter.Name] = value;
			}
			// sp_executesql: the statement, the parameters' declarations, then the parameters.
			if (string.Equals(procedure, "sp_executesql", StringComparison.OrdinalIgnoreCase))
				RunSql(null, (string)given[0], values, parameters);
			else
				RunSql(procedure, null, values, parameters);
		}

		// Runs a batch (parameters null) or an RPC call and writes its results.
		private void RunSql(string procedure, string sql, Dictionary<string, object> values, List<Parameter> parameters)
		{
			List<Result> results = new List<Result>();
			string error = null;
			try
			{
				if (procedure == null)
					runner.Run(sql, values, results);
				else
					runner.RunProcedure(procedure, values, results);
			}
			catch (Exception ex)
			{
				// The text is SQLite's or the runner's own, so it differs from the message SQL
				// Server would give for the same statement.
				error = ex.Message.Replace(Environment.NewLine, " ").Replace("\n", " ");
			}
			for (int i = 0; i < results.Count; i++)
			{
				bool last = parameters == null && error == null && i == results.Count - 1;
				if (results[i].Names != null)
					WriteResultSet(results[i]);
				WriteDone(parameters == null ? Done : DoneInProcedure, (last ? 0 : 1) | 0x10, results[i].Names != null ? 0xC1 : 0, results[i].Names != null ? results[i].Rows.Count : results[i].Count);
			}
			if (error != null)
			{
				WriteError(error);
				WriteDone(parameters == null ? Done : DoneProcedure, 2, 0, 0);
			}
			else if (parameters == null)
			{
				if (results.Count == 0)
					WriteDone(Done, 0, 0, 0);
			}
			else
			{
				object returnValue;
				w.Write((byte)0x79);
				w.Write(values.TryGetValue("@RETURN_VALUE", out returnValue) && returnValue != null ? Convert.ToInt32(returnValue, CultureInfo.InvariantCulture) : 0);
				for (int i = 0; i < parameters.Count; i++)
					if (parameters[i].Output)
					{
						w.Write((byte)0xAC);
						w.Write((ushort)i);
						WriteText((byte)parameters[i].Name.Length, parameters[i].Name);
						w.Write((byte)1);
						w.Write(0);
						w.Write((ushort)0);
						WriteType(parameters[i].Type);
						WriteValue(parameters[i].Type, values[parameters[i].Name]);
					}
				WriteDone(DoneProcedure, 0, 0, 0);
			}
		}

		// Begin (5), commit (7) and rollback (8) of SqlConnection.BeginTransaction's transaction.
		private void TransactionReply(byte[] message)
		{
			int request = BitConverter.ToUInt16(message, BitConverter.ToInt32(message, 0));
			if (request == 5)
			{
				runner.Execute("BEGIN");
				// The descriptor is a counter shared by all sessions in this process, not an
				// identifier SQL Server itself would issue.
				transaction = Interlocked.Increment(ref lastTransaction);
				WriteEnvChange(8, BitConverter.GetBytes(transaction), new byte[0]);
			}
			else if (request == 7 || request == 8)
				WriteEnvChange(request == 7 ? (byte)9 : (byte)10, new byte[0], EndTransaction(request == 7 ? "COMMIT" : "ROLLBACK"));
			else
				throw new NotSupportedException("Transaction request " + request);
			WriteDone(Done, 0, 0, 0);
		}

		// Commits or rolls back; a rollback SQLite has already made is no error. Gives the transaction's descriptor.
		private byte[] EndTransaction(string sql)
		{
			byte[] descriptor = BitConverter.GetBytes(transaction);
			transaction = 0;
			try
			{
				runner.Execute(sql);
			}
			catch (Exception) when (sql == "ROLLBACK")
			{
			}
			return descriptor;
		}

		private void WriteResultSet(Result result)
		{
			TdsType[] types = new TdsType[result.Names.Length];
			w.Write((byte)0x81);
			w.Write((ushort)types.Length);
			for (int i = 0; i < types.Length; i++)
			{
				types[i] = TdsType.Of(result.Types[i], result.DeclaredTypes[i]);
				w.Write(0);
				w.Write((ushort)1);
				WriteType(types[i]);
				WriteText((byte)result.Names[i].Length, result.Names[i]);
			}
			foreach (object[] row in result.Rows)
			{
				w.Write((byte)0xD1);
				for (int i = 0; i < types.Length; i++)
					WriteValue(types[i], row[i]);
			}
		}

		private static TdsType ReadType(BinaryReader r)
		{
			TdsType type = new TdsType(r.ReadByte(), 0);
			if (type.Code == TdsType.Int || type.Code == TdsType.Bit || type.Code == TdsType.Float || type.Code == TdsType.DateTime)
				type.Length = r.ReadByte();
			else if (type.Code == TdsType.Decimal || type.Code == TdsType.Numeric)
			{
				// Precision 38 so that a value a procedure gives back fits; the scale is the caller's.
				type.Length = r.ReadByte();
				r.ReadByte();
				type.Precision = 38;
				type.Scale = r.ReadByte();
			}
			else if (type.IsText)
			{
				type.Length = r.ReadUInt16();
				type.Collation = r.ReadBytes(5);
			}
			else
				throw new NotSupportedException("Parameter type 0x" + type.Code.ToString("X2"));
			return type;
		}

		private static object ReadValue(BinaryReader r, TdsType type)
		{
			if (type.IsText)
			{
				MemoryStream text = new MemoryStream();
				if (type.Length == 0xFFFF)
				{
					if (r.ReadUInt64() == ulong.MaxValue)
						return null;
					for (int count; (count = r.ReadInt32()) > 0; )
						text.Write(r.ReadBytes(count), 0, count);
				}
				else
				{
					int count = r.ReadUInt16();
					if (count == 0xFFFF)
						return null;
					text.Write(r.ReadBytes(count), 0, count);
				}
				return type.Encoding.GetString(text.ToArray());
			}
			int length = r.ReadByte();
			if (length == 0)
				return null;
			if (type.Code == TdsType.Int)
				return length == 1 ? r.ReadByte() : length == 2 ? r.ReadInt16() : length == 4 ? r.ReadInt32() : r.ReadInt64();
			if (type.Code == TdsType.Bit)
				return r.ReadByte() != 0;
			if (type.Code == TdsType.Float)
				return length == 4 ? r.ReadSingle() : r.ReadDouble();
			if (type.Code == TdsType.DateTime)
				return Epoch.AddDays(r.ReadInt32()).AddTicks(r.ReadUInt32() * 100000L / 3);
			bool positive = r.ReadByte() == 1;
			int[] data = new int[4];
			for (int i = 0; i < (length - 1) / 4; i++)
				data[i] = r.ReadInt32();
			return new SqlDecimal(type.Precision, type.Scale, positive, data).Value;
		}

		private void WriteType(TdsType type)
		{
			w.Write(type.Code);
			if (type.IsText)
			{
				w.Write((ushort)type.Length);
				w.Write(type.Collation);
			}
			else
				w.Write((byte)type.Length);
			if (type.Code == TdsType.Decimal || type.Code == TdsType.Numeric)
			{
				w.Write(type.Precision);
				w.Write(type.Scale);
			}
		}

		private void WriteValue(TdsType type, object value)
		{
			CultureInfo invariant = CultureInfo.InvariantCulture;
			if (value == null)
			{
				if (!type.IsText)
					w.Write((byte)0);
				else if (type.Length == 0xFFFF)
					w.Write(ulong.MaxValue);
				else
					w.Write((ushort)0xFFFF);
			}
			else if (type.Code == TdsType.Int)
			{
				long number = Convert.ToInt64(value, invariant);
				w.Write((byte)type.Length);
				if (type.Length == 1)
					w.Write((byte)number);
				else if (type.Length == 2)
					w.Write((short)number);
				else if (type.Length == 4)
					w.Write((int)number);
				else
					w.Write(number);
			}
			else if (type.Code == TdsType.Bit)
			{
				w.Write((byte)1);
				w.Write(Convert.ToBoolean(value, invariant));
			}
			else if (type.Code == TdsType.Float)
			{
				w.Write((byte)type.Length);
				if (type.Length == 4)
					w.Write(Convert.ToSingle(value, invariant));
				else
					w.Write(Convert.ToDouble(value, invariant));
			}
			else if (type.Code == TdsType.DateTime)
			{
				System.DateTime date = Convert.ToDateTime(value, invariant);
				w.Write((byte)8);
				w.Write((date.Date - Epoch).Days);
				w.Write((uint)(date.TimeOfDay.Ticks * 3 / 100000));
			}
			else if (type.Code == TdsType.Decimal || type.Code == TdsType.Numeric)
			{
				SqlDecimal number = SqlDecimal.ConvertToPrecScale(new SqlDecimal(Convert.ToDecimal(value, invariant)), type.Precision, type.Scale);
				w.Write((byte)17);
				w.Write((byte)(number.IsPositive ? 1 : 0));
				foreach (int part in number.Data)
					w.Write(part);
			}
			else
			{
				byte[] text = type.Encoding.GetBytes(value is System.DateTime ? ((System.DateTime)value).ToString("yyyy-MM-dd HH:mm:ss") : Convert.ToString(value, invariant));
				if (type.Length != 0xFFFF)
					w.Write((ushort)text.Length);
				else
				{
					w.Write((ulong)text.Length);
					if (text.Length > 0)
						w.Write(text.Length);
				}
				w.Write(text);
				if (type.Length == 0xFFFF)
					w.Write(0);
			}
		}

		private string ReadText(BinaryReader r, int length)
		{
			return Encoding.Unicode.GetString(r.ReadBytes(length * 2));
		}

		private void WriteText(byte length, string text)
		{
			w.Write(length);
			w.Write(Encoding.Unicode.GetBytes(text));
		}

		private void WriteEnvChange(byte kind, string value, string old)
		{
			w.Write((byte)0xE3);
			w.Write((ushort)(3 + 2 * (value.Length + old.Length)));
			w.Write(kind);
			WriteText((byte)value.Length, value);
			WriteText((byte)old.Length, old);
		}

		private void WriteEnvChange(byte kind, byte[] value, byte[] old)
		{
			w.Write((byte)0xE3);
			w.Write((ushort)(3 + value.Length + old.Length));
			w.Write(kind);
			w.Write((byte)value.Length);
			w.Write(value);
			w.Write((byte)old.Length);
			w.Write(old);
		}

		private void WriteError(string text)
		{
			const string server = "SqlServer";
			byte[] message = Encoding.Unicode.GetBytes(text);
			w.Write((byte)0xAA);
			w.Write((ushort)(14 + message.Length + 2 * server.Length));
			w.Write(50000);
			w.Write((byte)1);
			w.Write((byte)16);
			w.Write((ushort)text.Length);
			w.Write(message);
			WriteText((byte)server.Length, server);
			w.Write((byte)0);
			w.Write(1);
		}

		private void WriteDone(byte token, int status, int command, long count)
		{
			w.Write(token);
			w.Write((ushort)status);
			w.Write((ushort)command);
			w.Write(count);
		}
	}
}
