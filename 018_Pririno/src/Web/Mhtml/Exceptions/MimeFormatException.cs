using System;

namespace Pririno.Web.Mhtml.Exceptions
{
	/// <summary>
	/// Summary description for MimeFormatException.
	/// </summary>
	public class MimeFormatException : Exception
	{
		/// <summary>
		/// The mimePattern argument is dropped and the base message stays the default.
		/// </summary>
		public MimeFormatException(String mimePattern)
		{
		}
	}
}
