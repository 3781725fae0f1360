using System.Net;
using Pririno.MhtmlLib.Media.Artifacts;

namespace Pririno.MhtmlLib.Media.Handlers
{
	/// <summary>
	/// Extracts an artifact from an object in MHTML archive.
	/// </summary>
	public interface IContentFactory
	{
		/// <summary>
		/// The result may be null, and MhtmlDocument.CreateArtifact allows for that.
		/// </summary>
		ArtifactBase CreateArtifact(HttpWebResponse webResponse);
	}
}
