/*
 * Opens SqlClient connections for one of three fixed database names, and finds and reads the XML
 * file that holds the connection strings. Both GetSQLClientConnection overloads take their string
 * from a SQLCredentials object. The first builds that object from a customer id, and its
 * constructor calls LoadConnectionStrings, which calls GetConnectionStringFileLocation. The
 * support variant instead fills a template from decoded credentials and an application setting.
 * The methods that take a ref Exception clear it on entry, catch failures, wrap them with the
 * method name and arguments, and still return their result, so callers must check Exception before
 * using the connection or table.
 */
using Microsoft.VisualBasic;
using System;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Xml;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;

namespace zalvilix.sql
{
	/// <summary>
	/// Holds only static methods; the public constructor creates an instance with no state.
	/// </summary>
	public class Connection
	{
		public Connection()
		{
		}

		/// <summary>
		/// Builds credentials for CustomerId, then matches DatabaseName case-insensitively against
		/// efaact, efaactimage and efaactsystem to pick a string. Any other name leaves the string
		/// empty, so Open fails and the failure lands in Exception. Whenever Exception is set, the
		/// returned connection is not open.
		/// </summary>
		public static SqlConnection GetSQLClientConnection(int CustomerId, string DatabaseName, ref Exception Exception)
		{
			// Built outside the try because the constructor catches its own errors into its
			// Exception field; here they show up only as an empty string and an Open failure
			// below.
			SQLCredentials sQLCredentials = new SQLCredentials(CustomerId);
			SqlConnection sqlConnection = new SqlConnection();
			string eFAACT_ConnectionString = string.Empty;
			Exception = null;
			try
			{
				string lowerDatabaseName = DatabaseName.ToLower();
				// CompareString with false compares ordinally, so the ToLower above is what makes
				// the match case-insensitive: "eFAACTImage" becomes "efaactimage" and selects the
				// image string.
				if (Operators.CompareString(lowerDatabaseName, "efaact", false) != 0)
				{
					if (Operators.CompareString(lowerDatabaseName, "efaactimage", false) != 0)
					{
						if (Operators.CompareString(lowerDatabaseName, "efaactsystem", false) == 0)
						{
							eFAACT_ConnectionString = sQLCredentials.eFAACTSystem_ConnectionString;
						}
					}
					else
					{
						eFAACT_ConnectionString = sQLCredentials.eFAACTImage_ConnectionString;
					}
				}
				else
				{
					eFAACT_ConnectionString = sQLCredentials.eFAACT_ConnectionString;
				}
				sqlConnection.ConnectionString = eFAACT_ConnectionString;
				sqlConnection.Open();
			}
			catch (Exception exception)
			{
				// SetProjectError and ClearProjectError keep the Visual Basic Err object in step
				// with the catch; the message reads like
				// "zalvilix.sql.connection.getsqlclientconnection(42, eFAACT) - " followed by the
				// original error.
				ProjectData.SetProjectError(exception);
				Exception = new Exception(string.Concat(new string[] { "zalvilix.sql.connection.getsqlclientconnection(", CustomerId.ToString(), ", ", DatabaseName, ") - ", exception.ToString() }));
				ProjectData.ClearProjectError();
			}
			return sqlConnection;
		}

		/// <summary>
		/// Uses the same selection as the overload above, but with credentials the caller already
		/// loaded, so the file is not read again; the ref parameter is never reassigned.
		/// </summary>
		public static SqlConnection GetSQLClientConnection(ref SQLCredentials SQLCredentials, string DatabaseName, ref Exception Exception)
		{
			SqlConnection sqlConnection = new SqlConnection();
			string eFAACT_ConnectionString = string.Empty;
			Exception = null;
			try
			{
				string lowerDatabaseName = DatabaseName.ToLower();
				if (Operators.CompareString(lowerDatabaseName, "efaact", false) != 0)
				{
					if (Operators.CompareString(lowerDatabaseName, "efaactimage", false) != 0)
					{
						if (Operators.CompareString(lowerDatabaseName, "efaactsystem", false) == 0)
						{
							eFAACT_ConnectionString = SQLCredentials.eFAACTSystem_ConnectionString;
						}
					}
					else
					{
						eFAACT_ConnectionString = SQLCredentials.eFAACTImage_ConnectionString;
					}
				}
				else
				{
					eFAACT_ConnectionString = SQLCredentials.eFAACT_ConnectionString;
				}
				sqlConnection.ConnectionString = eFAACT_ConnectionString;
				sqlConnection.Open();
			}
			catch (Exception exception)
			{
				ProjectData.SetProjectError(exception);
				Exception = new Exception(string.Concat("zalvilix.sql.connection.getsqlclientconnection(SQLCredentials, ", DatabaseName, ") - ", exception.ToString()));
				ProjectData.ClearProjectError();
			}
			return sqlConnection;
		}

		/// <summary>
		/// Fills the template's bracketed tokens with DatabaseName, the username and password keys
		/// decoded by clsEncryptedQueryString, and the SupportDataSource setting, then opens the
		/// connection.
		/// </summary>
		public static SqlConnection GetSQLClientConnectionToSupport(string DatabaseName, ref Exception Exception)
		{
			SqlConnection sqlConnection = new SqlConnection();
			Exception = null;
			try
			{
				// Encrypt=True with TrustServerCertificate=False requires the server certificate
				// to validate; MultipleActiveResultSets lets one connection keep several readers
				// open.
				string connectionString = "Data Source=[DataSource];Initial Catalog=[DatabaseName];User ID=[UserName];Password=[Password];Encrypt=True;TrustServerCertificate=False;Connect Timeout=60;Pooling=True;MultipleActiveResultSets=True;Max Pool Size=500;";
				zalvilix.security.clsEncryptedQueryString connectionStringProperties = new zalvilix.security.clsEncryptedQueryString("ENCRYPTED_SUPPORT_CREDENTIALS_PLACEHOLDER");
				connectionString = connectionString.Replace("[DatabaseName]", DatabaseName);
				connectionString = connectionString.Replace("[UserName]", connectionStringProperties["username"]);
				connectionString = connectionString.Replace("[Password]", connectionStringProperties["password"]);
				connectionString = connectionString.Replace("[DataSource]", My.MySettingsProperty.Settings.SupportDataSource);
				sqlConnection.ConnectionString = connectionString;
				sqlConnection.Open();
			}
			catch (Exception exception)
			{
				ProjectData.SetProjectError(exception);
				Exception = new Exception(string.Concat("zalvilix.sql.connection.getsqlclientconnectiontosupport - ", exception.ToString()));
				ProjectData.ClearProjectError();
			}
			return sqlConnection;
		}

		/// <summary>
		/// Reads connectionstrings.xml from the folder chosen by GetConnectionStringFileLocation
		/// into a table named connectionstrings. DTD processing is prohibited, so a file that
		/// contains a DTD fails to load. On any failure, including a missing file, the table comes
		/// back empty or partly filled and Exception says why.
		/// </summary>
		public static DataTable LoadConnectionStrings(int CustomerId, ref Exception Exception)
		{
			Exception = null;
			DataTable dataTable = new DataTable()
			{
				TableName = "connectionstrings"
			};
			StreamReader streamReader = null;
			try
			{
				string connectionStringFileLocation = Connection.GetConnectionStringFileLocation();
				var connectionStringFile = new FileInfo(System.IO.Path.Combine(connectionStringFileLocation, "connectionstrings.xml"));
				if (!connectionStringFile.Exists)
				{
					throw new Exception("The connection strings file, " + connectionStringFile.FullName + ", is missing.");
				}
				streamReader = new StreamReader(connectionStringFile.FullName);
				XmlReaderSettings xmlReaderSettings = new XmlReaderSettings() { DtdProcessing = DtdProcessing.Prohibit, XmlResolver = null };
				dataTable.ReadXml(XmlReader.Create(streamReader, xmlReaderSettings));
			}
			catch (Exception exception)
			{
				ProjectData.SetProjectError(exception);
				Exception = new Exception("zalvilix.sql.connection.loadconnectionstrings - " + exception.ToString());
				ProjectData.ClearProjectError();
			}
			// The reader is closed in a separate try after the read, so it is released whether or
			// not the read failed; errors from Close are discarded.
			try
			{
				if (streamReader != null)
				{
					streamReader.Close();
				}
			}
			catch (Exception exception)
			{
				ProjectData.SetProjectError(exception);
				ProjectData.ClearProjectError();
			}
			return dataTable;
		}

		/// <summary>
		/// Takes the folder of this assembly from its CodeBase URI, then may replace it. If the
		/// last segment is not bin, the folder is kept only when it holds efaacthostedagent.exe or
		/// efaactagent.exe; otherwise the user's Personal folder is used. This method has no ref
		/// Exception and can throw.
		/// </summary>
		public static string GetConnectionStringFileLocation()
		{
			string folder = string.Empty;
			Assembly executingAssembly = Assembly.GetExecutingAssembly();
			UriBuilder path = new UriBuilder(executingAssembly.CodeBase);
			folder = System.IO.Path.GetDirectoryName(path.Path).Replace("%20", " ");
			// UBound picks the last segment, so C:\App\bin gives bin; the comparison is ordinal,
			// so Bin would not match.
			string[] folderNames = folder.Split(new char[] { '\\' });
			if (Operators.CompareString(folderNames[Information.UBound(folderNames, 1)], "bin", false) != 0)
			{
				DirectoryInfo directoryInfo = new DirectoryInfo(folder);
				bool agentFound = false;
				// Only this folder is searched, and names are compared after ToLower, so the agent
				// executables match in any case.
				FileInfo[] files = directoryInfo.GetFiles("*.exe");
				int index = 0;
				while (index < files.Length)
				{
					FileInfo fileInfo = files[index];
					if (Operators.CompareString(fileInfo.Name.ToLower(), "efaacthostedagent.exe", false) != 0 && Operators.CompareString(fileInfo.Name.ToLower(), "efaactagent.exe", false) != 0)
					{
						index++;
					}
					else
					{
						agentFound = true;
						break;
					}
				}
				if (!agentFound)
				{
					folder = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
				}
			}
			else if (Operators.CompareString(Environment.UserDomainName.ToLower(), "apphosting", false) == 0 && LikeOperator.LikeString(My.MyProject.Computer.Name.ToLower(), "app-websvr*-a", CompareMethod.Binary) && folder.Contains("reports") & folder.Contains("bin"))
			{
				// Reached only when the folder ends in bin, the domain is apphosting, the
				// lowercased machine name fits app-websvr*-a, and the path contains both reports
				// and bin; the non-short-circuit & evaluates both Contains calls.
				folder = "\\\\apphosting.example\\webresources\\content\\reports\\bin";
			}
			return folder;
		}
	}
}
