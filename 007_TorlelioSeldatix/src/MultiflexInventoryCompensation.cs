/*
 * Holds one output reference for an inventory compensation, read and written through
 * FeedVerifyOutput without checks.
 */
using System.Xml.Serialization;

using Torlelio.Seldatix.Controller;

namespace Torlelio.Seldatix
{
	/// <summary>
	/// Summary description for MultiflexInventoryCompensation.
	/// </summary>
	public class MultiflexInventoryCompensation: MultiflexCompensation
	{

		private MultiflexOutput feedVerifyOutput;

		public MultiflexInventoryCompensation()
		{
		
		}		

		public MultiflexOutput FeedVerifyOutput
		{
			get
			{
				return feedVerifyOutput;
			}
			set
			{
				feedVerifyOutput = value;
			}
		}
	}
}
