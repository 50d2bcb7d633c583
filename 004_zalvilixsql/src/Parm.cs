/*
 * Holds one SQL parameter as a name, an SqlDbType and a string value, and writes it in the
 * delimited text form that Parms.FromString reads back.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Data;
using System.Runtime.CompilerServices;

namespace zalvilix.sql
{
	[Serializable]
	public class Parm
	{
		private string proName;

		private SqlDbType proDataType;

		private string proValue;

		public SqlDbType DataType
		{
			get
			{
				return this.proDataType;
			}
			set
			{
				this.proDataType = value;
			}
		}

		public string Name
		{
			get
			{
				return this.proName;
			}
			set
			{
				this.proName = value;
			}
		}

		public string Value
		{
			get
			{
				return this.proValue;
			}
			set
			{
				this.proValue = value;
			}
		}

		/// <summary>
		/// DataType is left at the enum's zero value, BigInt.
		/// </summary>
		public Parm()
		{
			this.proName = string.Empty;
			this.proValue = string.Empty;
		}

		public Parm(string Name, SqlDbType DataType, string Value)
		{
			this.proName = string.Empty;
			this.proValue = string.Empty;
			this.proName = Name;
			this.proDataType = DataType;
			this.proValue = Value;
		}

		/// <summary>
		/// Writes three key/value pairs, with character 254 between each key and its value and
		/// character 255 between pairs, in the order name, datatype, value. Names and values that
		/// contain characters 253 to 255 do not read back intact.
		/// </summary>
		public override string ToString()
		{
			string text = "";
			text = text + "name" + Conversions.ToString(Strings.Chr(254)) + this.proName;
			text = text + Conversions.ToString(Strings.Chr(255)) + "datatype" + Conversions.ToString(Strings.Chr(254)) + this.proDataType.ToString();
			text = text + Conversions.ToString(Strings.Chr(255)) + "value" + Conversions.ToString(Strings.Chr(254)) + this.proValue;
			return text;
		}
	}
}
