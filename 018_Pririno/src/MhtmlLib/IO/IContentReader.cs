using Pririno.Web.Mhtml;

namespace Pririno.MhtmlLib.IO
{
	/// <summary>
	/// Defines a generic method for extracting mhtml content from a specified target.
	/// </summary>
	public interface IContentReader
	{
		/// <summary>
		/// Reads archive content
		/// </summary>
		/// <param name="mht">MHTML object to be written to.</param>
		void LoadMhtml(MhtmlDocument mht);
	}
}
