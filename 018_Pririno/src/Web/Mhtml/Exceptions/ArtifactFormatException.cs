namespace Pririno.Web.Mhtml.Exceptions
{
	/// <summary>
	/// Summary description for ArtifactFormatException.
	/// </summary>
	public class ArtifactFormatException
	{
		/// <summary>
		/// This type derives from nothing, so it cannot be thrown as written.
		/// </summary>
		public ArtifactFormatException()
		{
		}
	}
}
