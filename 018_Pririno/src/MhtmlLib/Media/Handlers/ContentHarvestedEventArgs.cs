using Pririno.MhtmlLib.Media.Artifacts;

namespace Pririno.MhtmlLib.Media.Handlers
{
	/// <summary>
	/// Carries the artifact that was captured.
	/// </summary>
	public class ContentHarvestedEventArgs
	{
		/// <summary>
		/// The artifact is stored as given, and null is allowed.
		/// </summary>
		private ArtifactBase m_artifact = null;
		public ContentHarvestedEventArgs(ArtifactBase artifact)
		{
			m_artifact = artifact;
		}

		public ArtifactBase Artifact
		{
			get { return m_artifact; }
		}
	}
}
