/*
 * Static helper that accepts a string only when it consists entirely of one or more digits, with
 * no sign.
 */
using System.Text.RegularExpressions;
namespace Torlelio.Seldatix.Functions
{
	/// <summary>
	/// generic functions
	/// </summary>
	public class Functions
	{
		public Functions()
		{
			
		}

		public static bool IsInteger(string theValue)
		{
			Regex _isNumber = new Regex(@"^\d+$"); 
			Match m=_isNumber.Match(theValue);
			return m.Success;
			
		}
		
	}

}
