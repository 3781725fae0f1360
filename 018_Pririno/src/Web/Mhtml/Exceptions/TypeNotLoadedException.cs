using System;

namespace Pririno.Web.Mhtml.Exceptions
{
	/// <summary>
	/// Summary description for TypeNotLoadedException.
	/// </summary>
	public class TypeNotLoadedException : Exception
	{
		/// <summary>
		/// Carries only a message, with no inner exception.
		/// </summary>
		public TypeNotLoadedException(string message) : base(message)
		{
		}
	}
}
