using System;
using System.Collections;
using System.Text.RegularExpressions;
using System.Resources;
using System.Xml;

using Pririno.Web.Mhtml;
using Pririno.MhtmlLib.Media.Artifacts;
using Pririno.Web.Mhtml.Configuration;

namespace Pririno.MhtmlLib.Media.Resolvers
{
    /// <summary>
    /// Stylesheet link resolver resolves references to external stylesheets.
    /// </summary>
    public class StylesheetLinkResolver : LinkResolverBase, IExpandedConfiguration
    {
        private bool m_srchCssFiles = true;
        private bool m_srchHtmlFiles = true;
        private bool m_includeNestedCss = true;

        //  Regular expression to locate styletag segments containing import statements
        private static Regex m_styleTagContainment = new Regex(Utilities.GetResolutionPattern("LR_STYLETAG_CONTAINMENT"),RegexOptions.IgnoreCase | RegexOptions.Compiled);
        //  Regular expression that locates url reference according to pattern 1
        private static Regex m_cssLinkTag = new Regex(LinkMatchPatterns.StylesheetPattern1,RegexOptions.IgnoreCase | RegexOptions.Compiled);
        //  Regular expression that locates an url reference according to pattern 2
        private static Regex m_cssImportRule = new Regex(LinkMatchPatterns.StylesheetPattern2,RegexOptions.IgnoreCase  | RegexOptions.Compiled);

        public void InitializeContext(XmlNode node)
        {
            //  Do nothing
        }

        /// <summary>
        /// Gets or sets a boolean indicating if this component should search
        /// for css links inside css objects.  This should be set to true
        /// except in cases where you want to preserve the original structure
        /// of a content tree.
        /// </summary>
        public bool SearchCSSFiles
        {
            get { return m_srchCssFiles; }
            set {m_srchCssFiles = value; }
        }

        /// <summary>
        /// Gets or sets a boolean indicating if this component should search
        /// for css links that were specified as import rules, either inside
        /// css content or within style tags of HTML content.
        /// </summary>
        public bool IncludeNestedCssFiles
        {
            get { return m_includeNestedCss; }
            set { m_includeNestedCss = value; }
        }

        /// <summary>
        /// Gets or sets a boolean indicating if this component should look for
        /// stylesheet references in HTML files.  If this property is set to
        /// true, the routine CSS contained within the style tags will be parsed
        /// and searched for stylesheet references.
        /// </summary>
        public bool SearchHTMLFiles
        {
            get { return m_srchHtmlFiles; }
            set { m_srchHtmlFiles = value; }
        }
        
        
        /// <summary>
        /// Extracts the hyperlink to the external css file from the
        /// input content based upon a regular expression match.
        /// </summary>
        /// <param name="contentData">Content data to be scanned.</param>
        /// <param name="baseUrl">Url that provides a base or root location for all links in this content.</param>
        /// <returns></returns>
        public override LinkIdentification[] LocateReferences(TextArtifact contentData, Uri baseUrl)
        {
            if (contentData == null)
                throw new ArgumentNullException("contentData");
            if(baseUrl == null)
                throw new ArgumentNullException("baseUrl");

            //  Create a temp queue to hold the links
            ArrayList linkHolder = new ArrayList();

            //  Get a string instance of contentData
            String mhtContent = contentData.ToString();

            //  Case: input contains raw CSS data
            if (contentData.ContentType == "text/css")
            {
                if (SearchCSSFiles)
                {
                    if (IncludeNestedCssFiles)
                    {
                        linkHolder.AddRange(Utilities.SearchContent(m_cssImportRule, mhtContent, baseUrl));
                    }
                }
            }

            //  Case: input contains HTML content
            if (contentData.ContentType == "text/html")
            {
                //  Check for include of stylesheets within the HTML
                if (SearchHTMLFiles)
                {
                    //  Case: The client wants the import files within the applied
                    //  stylesheets to be expanded.
                    if (IncludeNestedCssFiles)
                    {
                        //  Search for style tag containment
                        foreach (Match styleTagMatch in m_styleTagContainment.Matches(mhtContent))
                            linkHolder.AddRange(Utilities.SearchContent(m_cssImportRule, styleTagMatch.Value, baseUrl));
                    }

                    //  Capture the link tags with css type
                    linkHolder.AddRange(Utilities.SearchContent(m_cssLinkTag, mhtContent, baseUrl));
                }
            }

            //  Finally, return to caller
            LinkIdentification[] retVal = new LinkIdentification[linkHolder.Count];
            linkHolder.CopyTo(retVal);

            foreach (LinkIdentification id in retVal)
                OnHyperlinkFound(new HyperlinkFoundEventArgs(id.Url));

            return retVal;
        }
    }
}
