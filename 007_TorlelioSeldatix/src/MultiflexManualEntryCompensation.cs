/*
 * Stores a single float entered by hand; unlike its siblings it derives directly from
 * Compensation.
 */
using System.Xml.Serialization;

using Torlelio.Seldatix.Controller;

namespace Torlelio.Seldatix
{
	/// <summary>
	/// Summary description for MultiflexManualEntryCompensation.
	/// </summary>
	public class MultiflexManualEntryCompensation : Compensation
	{
		private float manualEntryValue;

		public MultiflexManualEntryCompensation()
		{
		}

		public float ManualEntryValue
		{
			get
			{
				return manualEntryValue;
			}
			set
			{
				manualEntryValue = value;
			}
		}
	}
}
