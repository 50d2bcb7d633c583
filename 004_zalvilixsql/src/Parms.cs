using Microsoft.VisualBasic;
using System;
using System.Data;
using System.Collections.Generic;
using Microsoft.VisualBasic.CompilerServices;
using System.Runtime.CompilerServices;

namespace zalvilix.sql
{
	[Serializable]
	public class Parms : List<Parm>
	{
		public Exception Exception;

		public Parms()
		{
			this.Exception = null;
		}

		public Parms(string Name, SqlDbType DataType, string Value)
		{
			this.Exception = null;
			base.Add(new Parm(Name, DataType, Value));
		}

		/// <summary>
		/// Joins each Parm's text with char 253 between items. An empty list gives an empty string.
		/// Any error is stored in Exception and is not thrown.
		/// </summary>
		public override string ToString()
		{
			string str = string.Empty;
			this.Exception = null;
			try
			{
				int count = base.Count - 1;
				for (int i = 0; i <= count; i++)
				{
					if (str.Length != 0)
					{
						str = str + Conversions.ToString(Strings.Chr(253)) + base[i].ToString();
					}
					else
					{
						str = base[i].ToString();
					}
				}
			}
			catch (Exception exception1)
			{
				ProjectData.SetProjectError(exception1);
				Exception exception = exception1;
				this.Exception = exception;
				ProjectData.ClearProjectError();
			}
			return str;
		}

		/// <summary>
		/// Appends the parsed items to the list and does not clear existing ones first. An empty
		/// Text still adds one Parm with default values. Unknown keys are skipped. A field with no
		/// char 254, or a datatype that is not a valid SqlDbType, stops parsing, leaving the items
		/// added so far and setting Exception.
		/// </summary>
		public void FromString(string Text)
		{
			this.Exception = null;
			try
			{
				string[] strArrays = Text.Split(new char[] { (char)(Strings.Chr(253)) });
				Parm instance = null;
				int num = Information.UBound(strArrays, 1);
				for (int i = 0; i <= num; i++)
				{
					string[] strArrays1 = strArrays[i].Split(new char[] { (char)(Strings.Chr(255)) });
					instance = new Parm();
					Parm parm = instance;
					int num1 = Information.UBound(strArrays1, 1);
					for (int j = 0; j <= num1; j++)
					{
						string[] strArrays2 = strArrays1[j].Split(new char[] { (char)(Strings.Chr(254)) });
						string str = strArrays2[0];
						if (Operators.CompareString(str, "name", false) != 0)
						{
							if (Operators.CompareString(str, "datatype", false) != 0)
							{
								if (Operators.CompareString(str, "value", false) == 0)
								{
									parm.Value = strArrays2[1];
								}
							}
							else
							{
								// The data type is parsed by name and ignores case, matching the
								// enum name written by Parm.ToString.
								parm.DataType = (SqlDbType)Enum.Parse(typeof(SqlDbType), strArrays2[1], true);
							}
						}
						else
						{
							parm.Name = strArrays2[1];
						}
					}
					parm = null;
					this.Add(instance);
				}
			}
			catch (Exception exception1)
			{
				ProjectData.SetProjectError(exception1);
				Exception exception = exception1;
				this.Exception = exception;
				ProjectData.ClearProjectError();
			}
		}
	}
}
