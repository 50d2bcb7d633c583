/*
 * Exposes a single MyComputer instance, created once, through the static Computer property.
 */
using Microsoft.VisualBasic;

namespace zalvilix.sql.My
{
	[HideModuleName]
	internal static class MyProject
	{
		private static readonly MyComputer computer = new MyComputer();

		internal static MyComputer Computer
		{
			get
			{
				return computer;
			}
		}
	}
}
