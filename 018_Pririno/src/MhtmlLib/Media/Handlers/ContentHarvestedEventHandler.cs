using Pririno.MhtmlLib.Media.Artifacts;

namespace Pririno.MhtmlLib.Media.Handlers
{
	/// <summary>
	/// The delegate for notification of captured content events.
	/// </summary>
	public delegate void ContentHarvestedEventHandler(object sender, ContentHarvestedEventArgs ea);
}
