namespace Pririno.Web.Mhtml
{
	/// <summary>
	/// Summary description for MhtmlDocumentException.
	/// </summary>
	public class MhtmlDocumentException
	{
		/// <summary>
		/// This type derives from nothing, so it cannot be thrown as written.
		/// </summary>
		public MhtmlDocumentException()
		{
		}
	}
}
