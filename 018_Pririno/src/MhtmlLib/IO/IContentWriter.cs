using Pririno.Web.Mhtml;

namespace Pririno.MhtmlLib.IO
{
	/// <summary>
	/// Defines a generic method for persisting mhtml content to a specified target.
	/// </summary>
	public interface IContentWriter
	{
		/// <summary>
		/// Implements the persistence mechanism.
		/// </summary>
		/// <param name="mht">MHTML object to be written.</param>
		void SaveMhtml(MhtmlDocument mht);
	}
}
