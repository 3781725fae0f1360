using System;
using System.Collections;
using System.Text.RegularExpressions;

using Pririno.Web.Mhtml;
using Pririno.MhtmlLib.Media.Artifacts;

namespace Pririno.MhtmlLib.Media.Resolvers
{
    /// <summary>
    /// Link resolver for frame content.
    /// </summary>
    public class FrameLinkResolver : LinkResolverBase
    {
        //  Regular expression that locates frame pattern matches
        private static Regex m_linkPatternFrmTag = new Regex(LinkMatchPatterns.FramePattern1, RegexOptions.IgnoreCase | RegexOptions.Compiled);
        //  Regular expressino that locates iframe pattern matches
        private static Regex m_linkPatternIFrmTag = new Regex(LinkMatchPatterns.FramePattern2, RegexOptions.IgnoreCase | RegexOptions.Compiled);

        /// <summary>
        /// Extracts the hyperlink to a frame tag from the input content based
        /// on an expected regex pattern.
        /// </summary>
        /// <param name="contentData">Content data to be scanned.</param>
        /// <param name="baseUrl">Url that provides a base or root location for all links in this content.</param>
        /// <returns></returns>
        public override LinkIdentification[] LocateReferences(TextArtifact contentData, Uri baseUrl)
        {
            if (contentData == null)
                throw new ArgumentNullException("contentData");
            if (baseUrl == null)
                throw new ArgumentNullException("baseUrl");

            //  Create a temp queue to hold the links
            ArrayList linkHolder = new ArrayList();

            //  Get a string instance of contentData
            String mhtContent = contentData.ToString();

            //  Grab only the static tags
            if (contentData.ContentType == "text/html")
            {
                linkHolder.AddRange(Utilities.SearchContent(m_linkPatternFrmTag, mhtContent, baseUrl));
                linkHolder.AddRange(Utilities.SearchContent(m_linkPatternIFrmTag, mhtContent, baseUrl));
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
