namespace Pririno.MhtmlLib.Media.Resolvers
{
	/// <summary>
	/// The delegate for notification of located hyperlinks.
	/// </summary>
	public delegate void HyperlinkFoundEventHandler(
		object sender, HyperlinkFoundEventArgs ea);
}
