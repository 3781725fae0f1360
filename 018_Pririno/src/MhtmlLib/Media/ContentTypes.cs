namespace Pririno.MhtmlLib.Media
{
	/// <summary>
	/// Known MIME content types.
	/// </summary>
	public static class ContentTypes
	{
		/// <summary>
		/// These constants are compared exactly against ContentType, for example in
		/// ImageLinkResolver.
		/// </summary>
		public const string Html = "text/html";
        public const string Css = "text/css";
	}
}
