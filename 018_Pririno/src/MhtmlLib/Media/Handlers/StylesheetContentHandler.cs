using System;
using System.Net;

using Pririno.MhtmlLib.Media.Artifacts;

namespace Pririno.MhtmlLib.Media.Handlers
{
  public class StylesheetContentHandler : TextContentHandler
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
      StylesheetArtifact css = new StylesheetArtifact(webResponse.GetResponseStream());
      // Parameters are stripped, leaving only the media type.
      css.ContentType = webResponse.ContentType.Split(';')[0];
      css.Location = webResponse.ResponseUri;

      // encode it correctly
      string encodingString = webResponse.CharacterSet;
      // An unrecognised charset name makes GetEncoding throw.
      if (encodingString != String.Empty)
        css.Encoding = System.Text.Encoding.GetEncoding(encodingString);

      // return the handled artifact instance
      return css;
    }
  }
}
