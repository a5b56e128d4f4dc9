using System.Xml.Serialization;

namespace Torlelio.Seldatix
{
	/// <summary>
	/// Summary description for Compensation.
	/// </summary>
	public class Compensation
	{
		/// <summary>
		/// Root of all compensation settings.
		/// </summary>
		public Compensation()
		{
			
		}
	}
}
