// Stand-in for the wMobSrv web service (wMobService.asmx) that 005_wMobPopis reaches through its proxy
// wMobTrans/wMobService.vb (document/literal SOAP 1.1, namespace http://wMobSrv/wMobService), with only
// the operations the program calls. Each does on the central SQL Server, through System.Data.SqlClient
// with the connection string the program sends, what the program's direct path does. The operation is
// the last part of the SOAPAction header; its parameters and answer are read and written with
// XmlSerializer from the method's own signature, as ASP.NET does for an .asmx (ref = sent and returned).
// Usage: mono wMobService.exe PORT   (answers http://127.0.0.1:PORT/ on any path)
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using System.IO;
using System.Net;
using System.Reflection;
using System.Text;
using System.Xml;
using System.Xml.Serialization;

namespace wMobService
{
	public static class wMobService
	{
		private const string Namespace = "http://wMobSrv/wMobService", Soap = "http://schemas.xmlsoap.org/soap/envelope/";

		private static void Main(string[] args)
		{
			HttpListener listener = new HttpListener();
			listener.Prefixes.Add("http://127.0.0.1:" + int.Parse(args[0]) + "/");
			listener.Start();
			Console.WriteLine("wMobService stand-in ready on http://127.0.0.1:" + args[0] + "/");
			while (true)
			{
				HttpListenerContext context = listener.GetContext();
				try
				{
					Answer(context);
				}
				catch (Exception ex)
				{
					Console.WriteLine(ex);
				}
				context.Response.Close();
			}
		}

		// Reads the call, runs the operation and writes its answer, or a SOAP fault with the error.
		private static void Answer(HttpListenerContext context)
		{
			string action = (context.Request.Headers["SOAPAction"] ?? "").Trim('"');
			MethodInfo method = typeof(wMobService).GetMethod(action.Substring(action.LastIndexOf('/') + 1), BindingFlags.Public | BindingFlags.Static);
			MemoryStream body = new MemoryStream();
			XmlWriter writer = XmlWriter.Create(body, new XmlWriterSettings { Encoding = new UTF8Encoding(false) });
			writer.WriteStartElement("soap", "Envelope", Soap);
			writer.WriteStartElement("soap", "Body", Soap);
			try
			{
				if (method == null || !action.StartsWith(Namespace + "/"))
					throw new ArgumentException("Unknown SOAPAction " + action);
				XmlReader reader = XmlReader.Create(context.Request.InputStream);
				reader.ReadToFollowing("Body", Soap);
				reader.ReadStartElement();
				reader.MoveToContent();
				object[] arguments = (object[])Serializer(method, false).Deserialize(reader);
				List<object> results = new List<object> { method.Invoke(null, arguments) };
				foreach (ParameterInfo parameter in method.GetParameters())
					if (parameter.ParameterType.IsByRef)
						results.Add(arguments[parameter.Position]);
				Serializer(method, true).Serialize(writer, results.ToArray());
			}
			catch (Exception ex)
			{
				context.Response.StatusCode = 500;
				writer.WriteStartElement("soap", "Fault", Soap);
				writer.WriteElementString("faultcode", "soap:Server");
				writer.WriteElementString("faultstring", (ex.InnerException ?? ex).Message);
				writer.WriteEndElement();
			}
			writer.WriteEndDocument();
			writer.Flush();
			context.Response.ContentType = "text/xml; charset=utf-8";
			context.Response.OutputStream.Write(body.GetBuffer(), 0, (int)body.Length);
		}

		// The request (every parameter) or the response (the result, then every ref parameter) of an
		// operation, each a wrapped element in the service's namespace.
		private static XmlSerializer Serializer(MethodInfo method, bool response)
		{
			List<XmlReflectionMember> members = new List<XmlReflectionMember>();
			if (response)
				members.Add(new XmlReflectionMember { MemberName = method.Name + "Result", MemberType = method.ReturnType });
			foreach (ParameterInfo parameter in method.GetParameters())
				if (!response || parameter.ParameterType.IsByRef)
					members.Add(new XmlReflectionMember { MemberName = parameter.Name, MemberType = parameter.ParameterType.IsByRef ? parameter.ParameterType.GetElementType() : parameter.ParameterType });
			XmlMembersMapping mapping = new XmlReflectionImporter().ImportMembersMapping(method.Name + (response ? "Response" : ""), Namespace, members.ToArray(), true);
			return XmlSerializer.FromMappings(new XmlMapping[] { mapping })[0];
		}

		// Answers that the service is up (pnlVer's test key T).
		public static string Proba()
		{
			return "wMobService OK " + DateTime.Now.ToString("dd.MM.yyyy HH:mm:ss", CultureInfo.InvariantCulture);
		}

		// The company name from Konfig, as pnlVer.TestirajBazaSQL reads it.
		public static bool DajImePret(string cnString, ref string ImePret, ref string Greska)
		{
			try
			{
				using (SqlConnection connection = new SqlConnection(cnString))
				{
					connection.Open();
					SqlDataReader reader = new SqlCommand("SELECT ImePret FROM Konfig", connection).ExecuteReader();
					if (!reader.Read())
					{
						Greska = "Konfig has no row";
						return false;
					}
					ImePret = Convert.ToString(reader["ImePret"]);
					return true;
				}
			}
			catch (Exception ex)
			{
				Greska = ex.Message;
				return false;
			}
		}

		// The last stock count of the unit, as BazaPopis.NajdiPoslPopis finds it (none: unit 1, today).
		public static bool NajdiPoslPopis(string cnString, string wSifOe, ref DateTime Datum, ref int Oe, ref int IdPopis, ref string Greska)
		{
			try
			{
				using (SqlConnection connection = new SqlConnection(cnString))
				{
					connection.Open();
					SqlCommand command = new SqlCommand("SELECT Sifra_Oe, Datum, IdPopis FROM Popis WHERE IDPopis<9999999 and Sifra_Oe=@Sifra_Oe ORDER BY IDPopis Desc", connection);
					command.Parameters.Add(new SqlParameter("@Sifra_Oe", wSifOe));
					SqlDataReader reader = command.ExecuteReader(CommandBehavior.SingleRow);
					if (reader.Read())
					{
						Oe = Convert.ToInt32(reader["Sifra_OE"]);
						Datum = Convert.ToDateTime(reader["Datum"]);
						IdPopis = reader["IdPopis"] is DBNull ? 0 : Convert.ToInt32(reader["IdPopis"]);
					}
					else
					{
						Oe = 1;
						Datum = DateTime.Today;
					}
					return true;
				}
			}
			catch (Exception ex)
			{
				Greska = ex.Message;
				return false;
			}
		}

		// Stores the lines of each list of dsPopis into count IDPopis through sp_ZacuvajLPopis, one
		// transaction a list, as pnlPratiWeb.VnesiPopisVoCen does, and answers in dsPopRez a row a list
		// (Sifra_OE, Broj_Lista, Status D or N, Opis). dsPop goes back as it came.
		public static bool VnesiPopisVoCen(string cnString, DateTime sDatum, string sOrgEd, ref DataSet dsPop, DataSet dsPopis, DataSet dsPopListi, ref DataSet dsPopRez, ref int IDPopis, ref string Greska)
		{
			if (IDPopis < 1)
			{
				Greska = "Nema vakov popis";
				return false;
			}
			DataSet rezultat = new DataSet();
			DataTable lists = rezultat.Tables.Add("Dok");
			foreach (string column in new[] { "Sifra_OE", "Broj_Lista", "Status", "Opis" })
				lists.Columns.Add(column, typeof(string));
			dsPopRez = rezultat;
			try
			{
				using (SqlConnection connection = new SqlConnection(cnString))
				{
					connection.Open();
					foreach (DataRow list in dsPopis.Tables[0].Rows)
					{
						int brojLista = Convert.ToInt32(list["Broj_Lista"]), broj = 1;
						List<KeyValuePair<string, decimal>> lines = new List<KeyValuePair<string, decimal>>();
						foreach (DataRow line in dsPopListi.Tables[0].Rows)
							if (Convert.ToInt32(line["Broj_Lista"]) == brojLista)
								lines.Add(new KeyValuePair<string, decimal>(Convert.ToString(line["Sifra_Art"]), Convert.ToDecimal(line["Kolic"])));
						SqlTransaction transaction = connection.BeginTransaction();
						try
						{
							for (int rbr = 1; rbr <= lines.Count; rbr++)
							{
								SqlCommand command = new SqlCommand("sp_ZacuvajLPopis", connection, transaction) { CommandType = CommandType.StoredProcedure };
								command.Parameters.Add(new SqlParameter("@IDPopis", IDPopis));
								command.Parameters.Add(new SqlParameter("@Broj", broj) { Direction = ParameterDirection.InputOutput });
								command.Parameters.Add(new SqlParameter("@Sifra_art", lines[rbr - 1].Key));
								command.Parameters.Add(new SqlParameter("@Popis", lines[rbr - 1].Value));
								command.Parameters.Add(new SqlParameter("@KontrSer", DBNull.Value));
								command.Parameters.Add(new SqlParameter("@TipUred", "W"));
								command.Parameters.Add(new SqlParameter("@Rbr", rbr));
								command.Parameters.Add(new SqlParameter("@NovNacin", "D"));
								command.ExecuteNonQuery();
								if (rbr == 1)
									broj = Convert.ToInt32(command.Parameters["@Broj"].Value);
							}
							transaction.Commit();
							lists.Rows.Add(sOrgEd, brojLista.ToString(), "D", "vns.vo lst." + broj);
						}
						catch (Exception)
						{
							try
							{
								transaction.Rollback();
							}
							catch (Exception)
							{
							}
							lists.Rows.Add(sOrgEd, brojLista.ToString(), "N", "ne e vnesena");
						}
					}
				}
			}
			catch (Exception ex)
			{
				Greska = ex.Message;
				return false;
			}
			return true;
		}

		// The items of the unit through sp_PrevzemiArtikli, as pnlPrevzemiWeb.CistoZemiArtikli asks.
		public static bool ZemiArtikliZaPopisNovo(string cnString, string OrgEd, string KlkDenaNazad, ref DataSet dsArt, ref string Greska, bool aktiv)
		{
			return Prevzemi("sp_PrevzemiArtikli", cnString, OrgEd, KlkDenaNazad, ref dsArt, ref Greska, aktiv);
		}

		// The barcodes of the unit through sp_PrevzemiBarKod, as pnlPrevzemiWeb.CistoZemiBar asks.
		public static bool ZemiABarkodZaPopisNovo(string cnString, string OrgEd, string KlkDenaNazad, ref DataSet dsArt, ref string Greska, bool aktiv)
		{
			return Prevzemi("sp_PrevzemiBarKod", cnString, OrgEd, KlkDenaNazad, ref dsArt, ref Greska, aktiv);
		}

		// @Datum_Dok (today less KlkDenaNazad days) only for more than 0 days, @Aktiven 'D' only when aktiv.
		private static bool Prevzemi(string procedure, string cnString, string OrgEd, string KlkDenaNazad, ref DataSet dsArt, ref string Greska, bool aktiv)
		{
			try
			{
				using (SqlConnection connection = new SqlConnection(cnString))
				{
					int days;
					SqlCommand command = new SqlCommand(procedure, connection) { CommandType = CommandType.StoredProcedure };
					command.Parameters.Add(new SqlParameter("@Sifra_Oe", OrgEd));
					if (int.TryParse(KlkDenaNazad, out days) && days > 0)
						command.Parameters.Add(new SqlParameter("@Datum_Dok", DateTime.Today.AddDays(-days).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)));
					if (aktiv)
						command.Parameters.Add(new SqlParameter("@Aktiven", "D"));
					DataSet zapisi = new DataSet();
					new SqlDataAdapter(command).Fill(zapisi);
					dsArt = zapisi;
					return true;
				}
			}
			catch (Exception ex)
			{
				Greska = ex.Message;
				return false;
			}
		}
	}
}
