/*
 * Factories that turn an HttpWebResponse into a text or XML artifact. Each wraps the response
 * stream and copies over the media type without its parameters, the response Uri and, when one is
 * given, the character set as an Encoding.
 */
using System;
using System.Net;
using System.Text;

using Pririno.MhtmlLib.Media.Artifacts;

namespace Pririno.MhtmlLib.Media.Handlers
{
	/// <summary>
	/// Summary description for TextContentHandler.
	/// </summary>
	public class TextContentHandler : ContentHandlerBase
	{
		public override ArtifactBase CreateArtifact(HttpWebResponse webResponse)
		{
			if(webResponse == null)
				throw new ArgumentNullException("webResponse");

			TextArtifact artifact = new TextArtifact(webResponse.GetResponseStream());
			// Keeps the part before the first ';', e.g. text/html; charset=utf-8 becomes
			// text/html.
			artifact.ContentType = webResponse.ContentType.Split(';')[0];
			artifact.Location = webResponse.ResponseUri;

			string charSet = webResponse.CharacterSet;
			// An empty CharacterSet leaves the artifact's Encoding unchanged; an unknown name
			// makes Encoding.GetEncoding throw ArgumentException.
			if(charSet != String.Empty)
				artifact.Encoding = Encoding.GetEncoding(charSet);
			return artifact;
		}
	}

	/// <summary>
	/// Summary description for XmlContentHandler.
	/// </summary>
	public class XmlContentHandler : TextContentHandler
	{
		public override ArtifactBase CreateArtifact(HttpWebResponse webResponse)
		{
			if(webResponse == null)
				throw new ArgumentNullException("webResponse");

			XmlArtifact artifact = new XmlArtifact(webResponse.GetResponseStream());
			artifact.ContentType = webResponse.ContentType.Split(';')[0];
			artifact.Location = webResponse.ResponseUri;

			string charSet = webResponse.CharacterSet;
			if(charSet != String.Empty)
				artifact.Encoding = Encoding.GetEncoding(charSet);
			return artifact;
		}
	}
}
