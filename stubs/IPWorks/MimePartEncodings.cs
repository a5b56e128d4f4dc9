// Stand-in for nsoftware IPWorks: the transfer encodings of a Mime part.
namespace nsoftware.IPWorks
{
	/// <summary>
	/// Content-Transfer-Encoding of one Mime part. A file part left at pe7Bit is sent as base64.
	/// </summary>
	public enum MimePartEncodings
	{
		pe7Bit,
		peQuotedPrintable,
		peBase64,
		pe8Bit
	}
}
