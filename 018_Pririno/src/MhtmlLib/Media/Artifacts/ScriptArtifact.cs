using System;
using System.IO;

namespace Pririno.MhtmlLib.Media.Artifacts
{
    /// <remarks>
    /// Script artifact is an encapsulation object for JavaScript, ECMAScript, or JavaScript file types.
    /// </remarks>
    [Serializable()]
    public class ScriptArtifact : TextArtifact
    {
        // Contains the script format for this item
        private ScriptFormat m_scrFmt = ScriptFormat.Unknown;
        
        /// <summary>
        /// Initializes a new script artifact with the given content.
        /// </summary>
        public ScriptArtifact (Stream contentData) : base(contentData){}

        /// <summary>
        /// Gets the script format for this artifact.
        /// </summary>
        public ScriptFormat ScriptFormat
        {
            get { return m_scrFmt; }
            set { m_scrFmt = value; }
        }
    }
}
