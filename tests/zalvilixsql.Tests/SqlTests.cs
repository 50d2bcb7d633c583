/*
 * Exercises the Parms, Parm and Connection types with xUnit facts. Parameter lists are
 * round-tripped through ToString and FromString, and damaged text shows how much FromString keeps
 * before setting Exception. One fact puts an empty agent file beside the test assembly, loads
 * connectionstrings.xml first absent and then written, and deletes both files afterward. The last
 * fact checks that a support connection comes back closed, with its error reported through the ref
 * argument.
 */
using System;
using System.Data;
using System.IO;
using zalvilix.sql;
using Xunit;

public class SqlTests
{
	[Fact]
	public void ParmsSurviveToStringAndFromString()
	{
		// The value contains a comma, so the round trip shows that commas inside values survive
		// serialization.
		var parms = new Parms("@name", SqlDbType.NVarChar, "Smith, J");
		parms.Add(new Parm("@start", SqlDbType.DateTime, "2026-01-31"));
		var back = new Parms();
		back.FromString(parms.ToString());
		Assert.Null(back.Exception);
		Assert.Equal(2, back.Count);
		Assert.Equal("@start", back[1].Name);
		Assert.Equal(SqlDbType.DateTime, back[1].DataType);
		Assert.Equal("Smith, J", back[0].Value);
	}

	[Fact]
	public void FromStringStopsAtABrokenFieldOrDatatype()
	{
		var good = new Parm("@a", SqlDbType.Int, "1").ToString();
		var noSeparator = new Parms();
		// Only the text after the valid parm is damaged, so the first parm stays in the list while
		// Exception records the failure.
		noSeparator.FromString(good + (char)253 + "name");
		Assert.NotNull(noSeparator.Exception);
		Assert.Single(noSeparator);

		var badType = new Parms();
		// Renaming the data type makes the only record unparsable, so nothing is added.
		badType.FromString(good.Replace("Int", "NotAType"));
		Assert.NotNull(badType.Exception);
		Assert.Empty(badType);
	}

	[Fact]
	public void LoadConnectionStringsReadsTheFileBesideTheAgent()
	{
		string folder = Path.GetDirectoryName(new Uri(typeof(Connection).Assembly.CodeBase).LocalPath);
		// An empty agent file is placed in the assembly folder before loading, and finally removes
		// it again.
		string agent = Path.Combine(folder, "efaactagent.exe");
		string file = Path.Combine(folder, "connectionstrings.xml");
		File.WriteAllText(agent, "");
		try
		{
			File.Delete(file);
			Exception ex = null;
			var missing = Connection.LoadConnectionStrings(286, ref ex);
			Assert.Contains("is missing", ex.Message);
			Assert.Equal(0, missing.Rows.Count);

			// An inline schema with CustomerId, DatabaseName and ConnectionString columns comes
			// before one data row whose CustomerId matches the requested 286.
			File.WriteAllText(file, "<connectionstrings><xs:schema id=\"connectionstrings\" xmlns:xs=\"http://www.w3.org/2001/XMLSchema\" xmlns:msdata=\"urn:schemas-microsoft-com:xml-msdata\"><xs:element name=\"connectionstrings\" msdata:IsDataSet=\"true\" msdata:MainDataTable=\"connectionstrings\"><xs:complexType><xs:choice maxOccurs=\"unbounded\"><xs:element name=\"connectionstrings\"><xs:complexType><xs:sequence><xs:element name=\"CustomerId\" type=\"xs:int\" minOccurs=\"0\"/><xs:element name=\"DatabaseName\" type=\"xs:string\" minOccurs=\"0\"/><xs:element name=\"ConnectionString\" type=\"xs:string\" minOccurs=\"0\"/></xs:sequence></xs:complexType></xs:element></xs:choice></xs:complexType></xs:element></xs:schema>" +
				"<connectionstrings><CustomerId>286</CustomerId><DatabaseName>eFAACT</DatabaseName><ConnectionString>x</ConnectionString></connectionstrings></connectionstrings>");
			var table = Connection.LoadConnectionStrings(286, ref ex);
			Assert.Null(ex);
			Assert.Equal("eFAACT", table.Rows[0]["DatabaseName"]);
		}
		finally
		{
			File.Delete(agent);
			File.Delete(file);
		}
	}

	[Fact]
	public void SupportConnectionWithNoServerComesBackClosedWithItsException()
	{
		Exception ex = null;
		var cn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", ref ex);
		Assert.Equal(ConnectionState.Closed, cn.State);
		Assert.Contains("getsqlclientconnectiontosupport", ex.Message);
	}
}
