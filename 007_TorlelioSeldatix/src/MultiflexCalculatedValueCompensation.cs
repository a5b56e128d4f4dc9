/*
 * Holds a single output reference for a calculated-value compensation, exposed through
 * FeedVerifyOutput with plain get and set and no checks.
 */
using System.Xml.Serialization;

using Torlelio.Seldatix.Controller;

namespace Torlelio.Seldatix
{
	/// <summary>
	/// Summary description for MultiflexCalculatedValueCompensation.
	/// </summary>
	public class MultiflexCalculatedValueCompensation: MultiflexCompensation
	{
		private MultiflexOutput feedVerifyOutput;

		public MultiflexCalculatedValueCompensation()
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
