/*
 * Resolves a customer id and loads that customer's three connection strings, decoding each through
 * clsEncryptedQueryString and taking the user name and password from the main one. All of this
 * happens in the constructor, using rows from Connection.LoadConnectionStrings, while Connection
 * creates this class to open connections. The constructor does not throw: errors go into the
 * public Exception field, and any string not yet loaded stays empty.
 */
using Microsoft.VisualBasic;
using System;
using System.Data;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.Win32;
using zalvilix.security;

namespace zalvilix.sql
{
	[Serializable]
	public class SQLCredentials
	{
		public Exception Exception;

		private string proUserName;

		private string proPassword;

		/// <summary>
		/// -1 means the id is not yet known.
		/// </summary>
		private int proCustomerID;

		private string proeFAACT_CNString;

		private string proeFAACTSystem_CNString;

		private string proeFAACTImage_CNString;

		public int CustomerID
		{
			get
			{
				return this.proCustomerID;
			}
			set
			{
				this.proCustomerID = value;
			}
		}

		public string eFAACT_ConnectionString
		{
			get
			{
				return this.proeFAACT_CNString;
			}
		}

		public string eFAACTImage_ConnectionString
		{
			get
			{
				return this.proeFAACTImage_CNString;
			}
		}

		public string eFAACTSystem_ConnectionString
		{
			get
			{
				return this.proeFAACTSystem_CNString;
			}
		}

		public string Password
		{
			get
			{
				return this.proPassword;
			}
			set
			{
				this.proPassword = value;
			}
		}

		public string Username
		{
			get
			{
				return this.proUserName;
			}
			set
			{
				this.proUserName = value;
			}
		}

		/// <summary>
		/// A CustomerID of -1 makes the constructor look the id up. Outside the apphosting domain,
		/// it scans the local SQL Server instance names for an EF_ instance other than EF_REPORTING
		/// and reads that instance's customerid value, stopping at the first value above -1. If
		/// none is found, the registry read fails, or the domain is apphosting, 286 is used.
		/// </summary>
		public SQLCredentials(int CustomerID)
		{
			this.Exception = null;
			this.proUserName = string.Empty;
			this.proPassword = string.Empty;
			this.proCustomerID = -1;
			this.proeFAACT_CNString = string.Empty;
			this.proeFAACTSystem_CNString = string.Empty;
			this.proeFAACTImage_CNString = string.Empty;
			string databaseName = string.Empty;
			this.proCustomerID = CustomerID;
			try
			{
				if (this.proCustomerID == -1)
				{
					if (Operators.CompareString(Environment.UserDomainName.ToLower(), "apphosting", false) != 0)
					{
						try
						{
							RegistryKey registryKey = null;
							string instanceName = string.Empty;
							// OpenSubKey returns null when the key is absent; the exception raised
							// on the next line is caught below and leads to 286.
							registryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\Microsoft\\Microsoft SQL Server\\Instance Names\\SQL", false);
							string[] valueNames = registryKey.GetValueNames();
							int index = 0;
							while (index < valueNames.Length)
							{
								instanceName = valueNames[index];
								// Names are uppercased before comparing, so ef_prod matches and
								// ef_reporting is skipped.
								if ((!instanceName.ToUpper().StartsWith("EF_") ? false : Operators.CompareString(instanceName.ToUpper(), "EF_REPORTING", false) != 0))
								{
									string instanceId = Conversions.ToString(registryKey.GetValue(instanceName, ""));
									RegistryKey instanceKey = null;
									instanceKey = Registry.LocalMachine.OpenSubKey(string.Concat("software\\microsoft\\microsoft sql server\\", instanceId, "\\mssqlserver"), false);
									// A missing customerid reads as "-1", so the scan goes on; a
									// non-numeric value throws and leads to 286.
									this.proCustomerID = Conversions.ToInteger(instanceKey.GetValue("customerid", "-1"));
									if (this.proCustomerID > -1)
									{
										break;
									}
								}
								index++;
							}
							if (this.proCustomerID == -1)
							{
								this.proCustomerID = 286;
							}
						}
						catch (Exception exception)
						{
							ProjectData.SetProjectError(exception);
							this.proCustomerID = 286;
							ProjectData.ClearProjectError();
						}
					}
					else
					{
						this.proCustomerID = 286;
					}
				}
				// Passing the field by ref lets the loader write its error straight into it; the
				// error is then rethrown so the outer catch wraps it again.
				DataTable connectionStrings = Connection.LoadConnectionStrings(this.proCustomerID, ref this.Exception);
				if (this.Exception != null)
				{
					throw this.Exception;
				}
				DataView dataViews = new DataView(connectionStrings);
				// The filter reads like CustomerId = '42' AND DatabaseName = 'eFAACT'. If no row
				// matches, dataViews[0] throws, which ends loading and leaves the later strings
				// empty.
				dataViews.RowFilter = string.Concat(new string[] { " CustomerId = '", Conversions.ToString(this.proCustomerID), "' AND DatabaseName = 'eFAACT'" });
				// The column holds an encoded query string whose ConnectionString key is the
				// usable connection string.
				clsEncryptedQueryString clsEncryptedQueryString = new clsEncryptedQueryString(Conversions.ToString(dataViews[0]["ConnectionString"]));
				this.proeFAACT_CNString = clsEncryptedQueryString["ConnectionString"];
				// Only the main string supplies Username and Password.
				this.GetConnectionStringProperties(this.eFAACT_ConnectionString, ref this.proUserName, ref this.proPassword, ref databaseName);
				dataViews.RowFilter = string.Concat(new string[] { " CustomerId = '", Conversions.ToString(this.proCustomerID), "' AND DatabaseName = 'eFAACTImage'" });
				clsEncryptedQueryString = new clsEncryptedQueryString(Conversions.ToString(dataViews[0]["ConnectionString"]));
				this.proeFAACTImage_CNString = clsEncryptedQueryString["ConnectionString"];
				dataViews.RowFilter = string.Concat(new string[] { " CustomerId = '", Conversions.ToString(this.proCustomerID), "' AND DatabaseName = 'eFAACTSystem'" });
				clsEncryptedQueryString = new clsEncryptedQueryString(Conversions.ToString(dataViews[0]["ConnectionString"]));
				this.proeFAACTSystem_CNString = clsEncryptedQueryString["ConnectionString"];
			}
			catch (Exception exception)
			{
				ProjectData.SetProjectError(exception);
				this.Exception = new Exception("zalvilix.sql.sqlcredentials(customerid) - " + exception.ToString());
				ProjectData.ClearProjectError();
			}
		}

		/// <summary>
		/// Cuts each value from its key to the next semicolon; 8, 9 and 16 are the lengths of "User
		/// ID=", "Password=" and "Initial Catalog=", so "User ID=app;Password=pw;" gives app and
		/// pw. Each key must appear exactly as written and be followed by a semicolon; otherwise
		/// IndexOf or Substring throws, which the constructor catches.
		/// </summary>
		private void GetConnectionStringProperties(string ConnectionString, ref string Username, ref string Password, ref string DatabaseName)
		{
			int userStart = ConnectionString.IndexOf("User ID=");
			int userEnd = ConnectionString.IndexOf(";", userStart);
			int passwordStart = ConnectionString.IndexOf("Password=");
			int passwordEnd = ConnectionString.IndexOf(";", passwordStart);
			int catalogStart = ConnectionString.IndexOf("Initial Catalog=");
			int catalogEnd = ConnectionString.IndexOf(";", catalogStart);
			Username = ConnectionString.Substring(userStart + 8, userEnd - (userStart + 8));
			Password = ConnectionString.Substring(passwordStart + 9, passwordEnd - (passwordStart + 9));
			DatabaseName = ConnectionString.Substring(catalogStart + 16, catalogEnd - (catalogStart + 16));
		}
	}
}
