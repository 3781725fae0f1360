using System;
using System.Net;

using Pririno.MhtmlLib.Media.Artifacts;

namespace Pririno.MhtmlLib.Media.Handlers
{
    /// <summary>
    /// Content handler for image artifacts.
    /// </summary>
    public class ImageContentHandler : BinaryContentHandler
    {
        /// <summary>
        /// Creates an artifact based on the content from a resource at the given address.
        /// </summary>
        /// <param name="webResponse"></param>
        /// <returns></returns>
        public override ArtifactBase CreateArtifact(HttpWebResponse webResponse)
        {
            if (webResponse == null)
                throw new ArgumentNullException("webResponse");

            ImageArtifact artifact = new ImageArtifact(webResponse.GetResponseStream());
            artifact.Location = webResponse.ResponseUri;
            artifact.ContentType = webResponse.ContentType;

            return artifact;
        }
    }
}
