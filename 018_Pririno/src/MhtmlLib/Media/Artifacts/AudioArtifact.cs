using System.IO;

namespace Pririno.MhtmlLib.Media.Artifacts
{
	public class AudioArtifact : BinaryArtifact
	{
		/// <summary>
		/// Initializes a new artifact with the given content.
		/// </summary>
		public AudioArtifact(Stream contentData) : base(contentData){}
	}
}
