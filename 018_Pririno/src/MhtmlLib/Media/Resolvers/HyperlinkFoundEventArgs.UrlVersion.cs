using System;

namespace Pririno.MhtmlLib.Media.Resolvers
{
	/// <summary>
	/// Carries the URL of a located hyperlink.
	/// </summary>
	public class HyperlinkFoundEventArgs
	{
		public HyperlinkFoundEventArgs(Uri url)
		{
			// The URL is stored without any null check.
			m_url = url;
		}
		private Uri m_url;
		public Uri Url
		{
			get { return m_url; }
		}
	}
}
