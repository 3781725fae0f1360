using System;
using System.Net;
using System.Text;

using Pririno.MhtmlLib.Media.Artifacts;

namespace Pririno.MhtmlLib.Media.Handlers
{
    /// <summary>
    /// Content handler for scripting artifacts.
    /// </summary>
    public class ScriptContentHandler : TextContentHandler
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

            ScriptArtifact artifact = new ScriptArtifact(webResponse.GetResponseStream());
            artifact.Location = webResponse.ResponseUri;
            artifact.ContentType = webResponse.ContentType;

            String htmlEncoding = webResponse.CharacterSet;
            if (htmlEncoding != String.Empty)
                artifact.Encoding = Encoding.GetEncoding(htmlEncoding);

            if (artifact.ContentType.ToLower().IndexOf("javascript") != -1)
                artifact.ScriptFormat = ScriptFormat.JavaScript;

            return artifact;
        }
    }
}
