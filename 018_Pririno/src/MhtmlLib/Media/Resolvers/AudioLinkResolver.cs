using System;
using System.Collections;
using System.Text.RegularExpressions;

using Pririno.MhtmlLib;
using Pririno.MhtmlLib.Media.Artifacts;

namespace Pririno.MhtmlLib.Media.Resolvers
{
  public class AudioLinkResolver : LinkResolverBase
  {
    /// <summary>
    /// Locate hyperlink references in the documents body content
    /// </summary>
    /// <param name="contentData">Resource content stream</param>
    /// <param name="baseUrl">Document Url</param>
    /// <returns>Collection of absolute resource links</returns>
    public override LinkIdentification[] LocateReferences(TextArtifact contentData, Uri baseUrl){
      if (contentData == null)
        throw new ArgumentNullException("contentData");

      if (baseUrl == null)
        throw new ArgumentNullException("baseUrl");

      // create an array list to hold the results
      ArrayList hrefs = new ArrayList();
            
      string contentStr = contentData.ToString();

      // only search for references within html files
      if (contentData.ContentType == "text/html"){
        // The match is exact and case-sensitive, so "text/HTML" or a content type with parameters
        // is skipped.
        hrefs.AddRange(Pririno.Web.Mhtml.Utilities.SearchContent(m_linkPatternBgSndTag, contentStr, baseUrl));
      }
                                
      // load the return value
      LinkIdentification[] result = new LinkIdentification[hrefs.Count];      
      // Every entry SearchContent returns must be a LinkIdentification, or CopyTo throws.
      hrefs.CopyTo(result);
      
      // announce each link found
      foreach(LinkIdentification url in result){
        // raise an event
        this.OnHyperlinkFound(new HyperlinkFoundEventArgs(url.Url));
      }
                        
      return result;
    }

    /// <summary>
    /// The pattern is compiled once and shared by all instances.
    /// </summary>
    private static Regex m_linkPatternBgSndTag = new Regex(LinkMatchPatterns.SoundPattern1,
      RegexOptions.Compiled | RegexOptions.IgnoreCase);

  }
}
