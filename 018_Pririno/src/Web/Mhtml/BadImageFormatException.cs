using System;

namespace Pririno.Web.Mhtml
{
	/// <summary>
	/// Summary description for BadImageFormatException.
	/// </summary>
	public class BadImageFormatException : Exception
	{
		public BadImageFormatException(string message) : base(message)
		{
		}
	}
}
