/*
 * Builds an AudioArtifact over the response stream. Location is taken from ResponseUri, and
 * ContentType is the full header value, including any parameters. A null response throws
 * ArgumentNullException.
 */
using System;
using System.Net;

using Pririno.MhtmlLib.Media.Artifacts;

namespace Pririno.MhtmlLib.Media.Handlers
{
  public class AudioContentHandler : BinaryContentHandler
  {
    public override ArtifactBase CreateArtifact(HttpWebResponse webResponse)
    {
      if (webResponse == null)
        throw new ArgumentNullException("webResponse");

      // return the handled artifact instance
      ArtifactBase a = new AudioArtifact(webResponse.GetResponseStream());
      a.Location = webResponse.ResponseUri;
      a.ContentType = webResponse.ContentType;
      return a;
    }
  }
}
