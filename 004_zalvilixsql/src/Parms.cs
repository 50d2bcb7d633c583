/*
 * Keeps an ordered list of Parm objects and converts it to and from one string, joining each
 * Parm's text with character 253. Both conversions clear the public Exception field first and
 * store any failure there instead of throwing, so callers check it after each call.
 */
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

		/// <summary>
		/// Starts the list with one parameter.
		/// </summary>
		public Parms(string Name, SqlDbType DataType, string Value)
		{
			this.Exception = null;
			base.Add(new Parm(Name, DataType, Value));
		}

		public override string ToString()
		{
			string text = string.Empty;
			this.Exception = null;
			try
			{
				// For an empty list, count is -1, so the loop is skipped and an empty string is
				// returned.
				int count = base.Count - 1;
				for (int i = 0; i <= count; i++)
				{
					// The first item goes in without a separator, so two items give the first
					// item, character 253, then the second.
					if (text.Length != 0)
					{
						text = text + Conversions.ToString(Strings.Chr(253)) + base[i].ToString();
					}
					else
					{
						text = base[i].ToString();
					}
				}
			}
			catch (Exception exception)
			{
				ProjectData.SetProjectError(exception);
				this.Exception = exception;
				ProjectData.ClearProjectError();
			}
			return text;
		}

		public void FromString(string Text)
		{
			this.Exception = null;
			try
			{
				// Results are appended to the existing list, which is not cleared. An empty Text
				// still splits into one item, so one default Parm is added.
				string[] items = Text.Split(new char[] { Strings.Chr(253) });
				Parm parm = null;
				int lastItem = Information.UBound(items, 1);
				for (int i = 0; i <= lastItem; i++)
				{
					string[] fields = items[i].Split(new char[] { Strings.Chr(255) });
					parm = new Parm();
					int lastField = Information.UBound(fields, 1);
					for (int j = 0; j <= lastField; j++)
					{
						// Keys match case-sensitively, and unknown keys are skipped. A pair
						// without character 254 has no index 1 and throws, which stops parsing;
						// the Parms read before it are kept. Enum.Parse ignores case, so "int"
						// parses as Int.
						string[] keyAndValue = fields[j].Split(new char[] { Strings.Chr(254) });
						string key = keyAndValue[0];
						if (Operators.CompareString(key, "name", false) != 0)
						{
							if (Operators.CompareString(key, "datatype", false) != 0)
							{
								if (Operators.CompareString(key, "value", false) == 0)
								{
									parm.Value = keyAndValue[1];
								}
							}
							else
							{
								parm.DataType = (SqlDbType)Enum.Parse(typeof(SqlDbType), keyAndValue[1], true);
							}
						}
						else
						{
							parm.Name = keyAndValue[1];
						}
					}
					this.Add(parm);
				}
			}
			catch (Exception exception)
			{
				ProjectData.SetProjectError(exception);
				this.Exception = exception;
				ProjectData.ClearProjectError();
			}
		}
	}
}
