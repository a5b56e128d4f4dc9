using System.Xml.Serialization;

namespace Torlelio.Seldatix
{
	/// <summary>
	/// Summary description for MultiflexCompensation.
	/// </summary>
	public class MultiflexCompensation : Compensation
	{
		/// <summary>
		/// Base for the compensation settings of this controller series.
		/// </summary>
		public MultiflexCompensation()
		{
			
		}
	}
}
