using System;
using System.IO;

namespace Pririno.MhtmlLib.Media.Artifacts
{
    /// <remarks>
    /// HTML Artifact is responsible for encapsulating content data with HTML content.
    /// </remarks>
    [Serializable()]
    public class HtmlArtifact : TextArtifact
    {
        /// <summary>
        /// Generates a new instance of an HTML artifact.
        /// </summary>
        public HtmlArtifact(Stream contentData) : base(contentData){}
    }
}
