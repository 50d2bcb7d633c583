/*
 * A named list of SqlParameter objects that adds nothing to List.
 */
using System.Data.SqlClient;
using System.Collections.Generic;
using System.Runtime.CompilerServices;

namespace zalvilix.sql
{
	public class SQLParameter : List<SqlParameter>
	{
		public SQLParameter()
		{
		}
	}
}
