using System;
using System.Text.RegularExpressions;
using System.Xml;
using Pririno.MhtmlLib.Media.Artifacts;

using Pririno.Web.Mhtml;
using Pririno.Web.Mhtml.Configuration;

namespace Pririno.MhtmlLib.Media.Resolvers
{
	/// <summary>
	/// Specifies hyperlink resolution criteria for HTML content
	/// </summary>
	public class ImageLinkResolver : LinkResolverBase, IExpandedConfiguration
	{
        // Value Initialization
		private bool m_inclBackImgs = true;
		private bool m_inclForeImgs = true;
        private bool m_srchCssFiles = true;
        private bool m_srchHtmlFiles = true;

        /// <summary>
        /// Style blocks and style attributes are cut out first so the background-image pattern runs
        /// only inside CSS text and not across the whole HTML page.
        /// </summary>
        private static Regex m_styleTagContainment = new Regex(
            Utilities.GetResolutionPattern("LR_STYLETAG_CONTAINMENT"), RegexOptions.Compiled | RegexOptions.IgnoreCase);
        private static Regex m_styleAttContainment = new Regex(
            Utilities.GetResolutionPattern("LR_STYLEATT_CONTAINMENT"), RegexOptions.Compiled | RegexOptions.IgnoreCase);

        /// <summary>
        /// Pattern 1 matches background images written as tag attributes, and pattern 2 matches CSS
        /// url() references. Pattern 2 serves both stylesheets and inline style text.
        /// </summary>
        private static Regex m_linkPatternBkTag = new Regex(LinkMatchPatterns.BackImagePattern1, RegexOptions.Compiled | RegexOptions.IgnoreCase);
        private static Regex m_linkPatternStyleAtt = new Regex(LinkMatchPatterns.BackImagePattern2, RegexOptions.Compiled | RegexOptions.IgnoreCase);

        private static Regex m_linkPatternImgTag = new Regex(LinkMatchPatterns.ForeImagePattern1, RegexOptions.Compiled | RegexOptions.IgnoreCase);
        private static Regex m_linkPatternImgBntTag = new Regex(LinkMatchPatterns.ForeImagePattern2, RegexOptions.Compiled | RegexOptions.IgnoreCase);
		
        /// <summary>
        /// Specify whether to include resolution of background image linkages
        /// </summary>
        public bool IncludeBackgroundImages
        {
            get { return m_inclBackImgs; }
            set { m_inclBackImgs = value; }
        }

        /// <summary>
        /// Specify whether to include resolution of fore image linkages
        /// </summary>
        public bool IncludeForegroundImages
        {
            get { return m_inclForeImgs; }
            set { m_inclForeImgs = value; }
        }

        /// <summary>
        /// Specifies whether to evaluate embedded CSS files
        /// </summary>
        public bool EvaluateCssFiles
        {
            get { return m_srchCssFiles; }
            set { m_srchCssFiles = value; }
        }

        /// <summary>
        /// Specifies whether to evaluate embedded HTML files
        /// </summary>
        public bool EvaluateHtmlFiles
        {
            get { return m_srchHtmlFiles; }
            set { m_srchHtmlFiles = value; }
        }

        /// <summary>
        /// Resolves the references to the supplied content data, given a Base Url.
        /// </summary>
        /// <param name="contentData">Content to be evaluated.</param>
        /// <param name="baseUrl">Base Url for the specified content.</param>
        /// <exception cref="ArgumentNullException">An argument was null.</exception>
        public override LinkIdentification[] LocateReferences(TextArtifact contentData, Uri baseUrl)
        {
            // Both arguments are checked before any searching, so a null never reaches the regex
            // calls.
            if (contentData == null) throw new ArgumentNullException("contentData");
            if (baseUrl == null) throw new ArgumentNullException("baseUrl");

            LinkIdentification[] links;
            
            // track located links
            System.Collections.ArrayList discLinks = new System.Collections.ArrayList();

            // get string representation of page content
            string content = contentData.ToString();

            // Only CSS and HTML content are searched. Any other content type yields an empty
            // array, and no event is raised for it.
            if (contentData.ContentType == ContentTypes.Css)
            {
                // A stylesheet holds only background references, so the foreground flag has no
                // effect here.
                if (EvaluateCssFiles && IncludeBackgroundImages)
                {
                    discLinks.AddRange(
                        Utilities.SearchContent(m_linkPatternStyleAtt, content, baseUrl)
                        );
                }
            }
            else if (contentData.ContentType == ContentTypes.Html)
            {
                if (EvaluateHtmlFiles)
                {
                    // The results are appended in a fixed order: style tags, then style
                    // attributes, then background attributes, then image tags, then the second
                    // foreground pattern. The same URL can appear more than once when two patterns
                    // both match it.
                    if (IncludeBackgroundImages)
                    {
                        // find background URLs in style tags
                        foreach (Match m in m_styleTagContainment.Matches(content))
                        {
                            discLinks.AddRange(
                                Utilities.SearchContent(m_linkPatternStyleAtt, m.Value, baseUrl)
                                );
                        }

                        // find background URLs in style attributes
                        foreach (Match m in m_styleAttContainment.Matches(content))
                        {
                            discLinks.AddRange(
                                Utilities.SearchContent(m_linkPatternStyleAtt, m.Value, baseUrl)
                                );
                        }

                        discLinks.AddRange(
                            Utilities.SearchContent(m_linkPatternBkTag, content, baseUrl)
                            );
                    }

                    if (IncludeForegroundImages)
                    {
                        discLinks.AddRange(
                            Utilities.SearchContent(m_linkPatternImgTag, content, baseUrl)
                            );

                        discLinks.AddRange(
                            Utilities.SearchContent(m_linkPatternImgBntTag, content, baseUrl)
                            );
                    }
                } 
            }

            // The results are copied to a typed array before the events fire, so the returned set
            // is already complete when handlers run.
            links = new LinkIdentification[discLinks.Count];
            discLinks.CopyTo(links);

            // One event is raised for each entry, duplicates included, and the events fire in the
            // order the links were found.
            foreach (LinkIdentification link in links)
            {
                OnHyperlinkFound(
                    new HyperlinkFoundEventArgs(link.Url));
            }

            return links;
        }

        /// <summary>
        /// Implements the IExpandedConfiguration.InitializeContext method.  This is the method where
        /// configuration related to the resolver is read in.
        /// </summary>
        /// <param name="node">Node of data from which to build configuration data.</param>
        /// <exception cref="ArgumentNullException">Argument was null</exception>
        public void InitializeContext(XmlNode node)
        {
            if (node == null) throw new ArgumentNullException("node");

            // Any attribute that is missing leaves its current value in place, and every default
            // is true. A value that is present but not "true" or "false" makes bool.Parse throw a
            // FormatException, and the flags parsed before it stay changed.
            XmlAttribute cssEval = node.Attributes["evalCss"];
            XmlAttribute htmlEval = node.Attributes["evalHtml"];
            XmlAttribute includeBack = node.Attributes["includeBackImg"];
            XmlAttribute includeFore = node.Attributes["includeForeImg"];

            if (cssEval != null)
                EvaluateCssFiles = bool.Parse(cssEval.Value);

            if (htmlEval != null)
                EvaluateHtmlFiles = bool.Parse(htmlEval.Value);

            if (includeBack != null)
                IncludeBackgroundImages = bool.Parse(includeBack.Value);

            if (includeFore != null)
                IncludeForegroundImages = bool.Parse(includeFore.Value);
        }
    }
}
