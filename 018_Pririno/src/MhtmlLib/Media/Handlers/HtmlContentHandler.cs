using System;
using System.Net;

using Pririno.MhtmlLib.Media.Artifacts;

namespace Pririno.MhtmlLib.Media.Handlers
{
  public class HtmlContentHandler : TextContentHandler
  {
    /// <summary>
    /// Create the artifact instance to be retuned to the caller
    /// </summary>
    /// <param name="webResponse"></param>
    public override ArtifactBase CreateArtifact(HttpWebResponse webResponse)
    {
      if (webResponse == null)
        throw new ArgumentNullException("webResponse");
      
      // create the document
      HtmlArtifact html = new HtmlArtifact(webResponse.GetResponseStream());
      // Parameters such as charset are stripped, so "text/html; charset=utf-8" becomes
      // "text/html".
      html.ContentType = webResponse.ContentType.Split(';')[0];
      html.Location = webResponse.ResponseUri;

      // encode it correctly
      string encodingString = webResponse.CharacterSet;
      // CharacterSet is compared only with empty; an unknown charset name makes GetEncoding throw.
      if (encodingString != String.Empty)
        html.Encoding = System.Text.Encoding.GetEncoding(encodingString);

      // return the handled artifact instance
      return html;
    }
  }
}
