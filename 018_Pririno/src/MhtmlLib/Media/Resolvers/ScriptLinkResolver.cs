using System;
using System.Xml;

using Pririno.Web.Mhtml;
using Pririno.MhtmlLib.Media.Artifacts;
using Pririno.Web.Mhtml.Configuration;
using System.Text.RegularExpressions;
using System.Collections;

namespace Pririno.MhtmlLib.Media.Resolvers
{
    /// <summary>
    /// Script link resolver reocgnizes references to scripts located external to a document.
    /// </summary>
    public class ScriptLinkResolver : LinkResolverBase, IExpandedConfiguration
    {
        //  Configuration properties of this component
        private bool m_includeJSScr = true;
        private bool m_includeVBScr = true;

        //  Regular expression that locates url reference according to pattern 1
        private static Regex m_linkPatternVBscr = new Regex(LinkMatchPatterns.ScriptPattern1, RegexOptions.IgnoreCase | RegexOptions.Compiled);
        //  Regular expression that locates url reference according to pattern 2
        private static Regex m_linkPatternJSscr = new Regex(LinkMatchPatterns.ScriptPattern2, RegexOptions.IgnoreCase | RegexOptions.Compiled);

        public void InitializeContext(XmlNode node)
        {
            if (node == null)
                throw new ArgumentNullException("node");

            XmlAttribute jsAttr = node.Attributes["includeJs"];
            XmlAttribute vbsAttr = node.Attributes["includeVbs"];

            if (jsAttr != null)
                IncludeJSScripts = Boolean.Parse(jsAttr.Value);
            if (vbsAttr != null)
                IncludeVBScripts = Boolean.Parse(vbsAttr.Value);
        }

        /// <summary>
        /// Gets or sets a boolean indicating if this component should include
        /// visual basic scripts it locates in HTML content.
        /// </summary>
        public bool IncludeVBScripts
        {
            get { return m_includeVBScr; }
            set { m_includeVBScr = value; }
        }

        /// <summary>
        /// Gets or sets a boolean indicating if this component should include
        /// java scripts that it locates in HTML content.
        /// </summary>
        public bool IncludeJSScripts
        {
            get { return m_includeJSScr; }
            set { m_includeJSScr = value; }
        }

        /// <summary>
        /// Extracts the hyperlink to embedded scripts from the input content
        /// based upon a valid regular expression match.
        /// </summary>
        /// <param name="contentData">Content data to be scanned.</param>
        /// <param name="baseUrl">Url that provides a base or root location for all links in this content.</param>
        /// <returns></returns>
        public override LinkIdentification[] LocateReferences(TextArtifact contentData, Uri baseUrl)
        {
            //  Check for null
            if (contentData == null)
                throw new ArgumentNullException("contentData");
            if (baseUrl == null)
                throw new ArgumentNullException("baseUrl");

            //  Create a temp queue to hold the links
            ArrayList linkHolder = new ArrayList();

            //  Get a string instance of contentData
            String mhtContent = contentData.ToString();

            //  Grab script references in HTML content.
            if (contentData.ContentType == "text/html")
            {
                if (IncludeVBScripts)
                {
                    linkHolder.AddRange(Utilities.SearchContent(m_linkPatternVBscr, mhtContent, baseUrl));
                }
                if (IncludeJSScripts)
                {
                    linkHolder.AddRange(Utilities.SearchContent(m_linkPatternJSscr, mhtContent, baseUrl));
                }
            }

            LinkIdentification[] retVal = new LinkIdentification[linkHolder.Count];
            linkHolder.CopyTo(retVal);

            foreach (LinkIdentification id in retVal)
                OnHyperlinkFound(new HyperlinkFoundEventArgs(id.Url));

            return retVal;
        }
    }
}
