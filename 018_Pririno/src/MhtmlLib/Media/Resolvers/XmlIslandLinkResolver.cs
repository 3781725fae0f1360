using System;
using System.Collections;
using System.Text.RegularExpressions;

using Pririno.Web.Mhtml;
using Pririno.MhtmlLib.Media.Artifacts;

namespace Pririno.MhtmlLib.Media.Resolvers
{
    /// <summary>
    /// Link resolver that extracts links out of XmlIslands inside HTML pages.
    /// </summary>
    public class XmlIslandLinkResolver : LinkResolverBase
    {
        //  Regular expression that locates url reference according to pattern 1
        private static Regex m_linkPatternBgSndTag = new Regex(LinkMatchPatterns.XmlPattern1, RegexOptions.IgnoreCase | RegexOptions.Compiled);
        
        /// <summary>
        /// Extracts the hyperlink to an xml island from the input content based
        /// on an expected regex pattern.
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

            //  Grab xml island references in HTML content.
            if (contentData.ContentType == "text/html")
            {
                linkHolder.AddRange(Utilities.SearchContent(m_linkPatternBgSndTag, mhtContent, baseUrl));
            }

            LinkIdentification[] retVal = new LinkIdentification[linkHolder.Count];
            linkHolder.CopyTo(retVal);

            foreach (LinkIdentification id in retVal)
                OnHyperlinkFound(new HyperlinkFoundEventArgs(id.Url));

            return retVal;
        }
    }
}
