using System;
using System.IO;
using System.Net;
using System.Collections;
using System.Text.RegularExpressions;

using Pririno.Web.Mhtml;
using Pririno.MhtmlLib.Collections;
using Pririno.MhtmlLib.Media.Artifacts;
using Pririno.MhtmlLib.Media.Handlers;
using Pririno.MhtmlLib.Media.Resolvers;
using Pririno.MhtmlLib.Exceptions;

namespace Pririno.MhtmlLib.IO
{
    /// <remarks>
    /// HTTP Content adapter uses web protocols to read content out of a web server and
    /// house the content in a archive.
    /// </remarks>
    public class HttpContentAdapter : IContentReader
    {
        //  Base address of the adapter
        private Uri m_base = null;

        //  Affected mht document
        private MhtmlDocument m_affectedMht = null;

        /// <summary>
        /// Initializes specific components runtime environment.  Loading handlers an resolvers
        /// found in the configuration file.
        /// </summary>
        static HttpContentAdapter()
        {
            foreach (MimeHandlerInfo mhi in ConfigManager.GetMimeHandlers())
                ContentHandlerBase.RegisteredHandlers.Add(mhi);

            foreach (ResolverInfo ri in ConfigManager.GetLinkResolvers())
                LinkResolverBase.Register(ri.Name, ri.Resolver);
        }

        /// <summary>
        /// Initializes a new adapter with a base address.
        /// </summary>
        /// <param name="webAddress">Base web address.</param>
        public HttpContentAdapter(Uri webAddress)
        {
            if (webAddress == null)
                throw new ArgumentNullException("webAddress","Must specify a web location.");
            
            m_base = webAddress;
        }

        /// <summary>
        /// Initializes a new adapter with a base address as string.
        /// </summary>
        /// <param name="baseAddress">Base web address of type string.</param>
        public HttpContentAdapter(String baseAddress) : this (new Uri(baseAddress)){}

        public void LoadMhtml(MhtmlDocument mht)
        {
            //
            //  STEP 1
            //  Load web content. Create a predefined mht object.
            //
            if (mht == null)
                throw new ArgumentNullException("mht","Must specify a document to populate.");
            m_affectedMht = mht;
            mht.Clear();

            //  Record the MHT information
            mht.CaptureDate = DateTime.Now;
            mht.BaseUrl = BaseUrl;

            //  Load web content
            WebHarvester wh = new WebHarvester(mht);
            ArtifactBase[] contentPile = wh.Capture();

            //  Set the base page into the document
            m_affectedMht.BaseHtml = (HtmlArtifact)contentPile[0];
        }

        /// <summary>
        /// Address of the content set to be read.
        /// </summary>
        public Uri BaseUrl
        {
            get { return m_base; }
        }

        /// <summary>
        /// Content harvester helper class that loads and parses the content at a
        /// given web location.
        /// </summary>
        private class WebHarvester
        {
            //  Holds base address information
            private LinkIdentification m_baseHtmlAddress;

            //  A chopping queue request is somewhat highly coupled with the mht
            //  document objects.  Nevertheless, this solution works but the mht
            //  document is refenced from this component.
            private MhtmlDocument m_mhtDoc = null;
            //  The capture helper calls itself to extract the content  
            //  from a given uri.  Once contents are extracted, all the applied
            //  resolvers are applied to this content effectively locating new
            //  resources to be harvested and included within the mht archive.
            private ArtifactBase[] CaptureHelper(Uri targetUrl)
            {
                //  Load primary content
                ArtifactBase primaryContent = GetWebContent(targetUrl);
                if (primaryContent == null)
                    return null;

                ArrayList valHolder = new ArrayList();

                if (!m_mhtDoc.m_graph.Contains(primaryContent.Location.ToString()))
                {
                    //  Add the located content
                    m_mhtDoc.Artifacts.Add(primaryContent);

                    //  Locate external references
                    if (primaryContent.ContentType == "text/html"
                        || primaryContent.ContentType == "text/css")
                    {

                        LinkIdentification[] lnkIds = ResolveLinks((TextArtifact)primaryContent);
                        foreach (LinkIdentification luid in lnkIds)
                        {
                            //  Assume content does not overlap
                            bool doesOverlapWithScript = false;

                            //  Check for the overlap
                            if (primaryContent.ContentType == "text/html")
                            {
                                MatchCollection mc = System.Text.RegularExpressions.Regex.Matches(
                                    primaryContent.ToString(),
                                    LinkMatchPatterns.LR_SCRIPTTAG_CONTAINMENT);

                                foreach (Match m in mc)
                                {
                                    Group mg = m.Groups["scrarea"];
                                    int startPos = mg.Index;
                                    int endPos = mg.Index + mg.Length;

                                    if (luid.StartOffset >= startPos
                                        && luid.StartOffset <= endPos)
                                    {
                                        doesOverlapWithScript = true;
                                        break;
                                    }
                                }
                                if (doesOverlapWithScript)
                                    continue;
                            }

                            //  The results of the capture can importantly be null
                            //  do not use directly with out checking this.
                            ArtifactBase[] resultArtifacts = null;
                            
                            //  Copture artifacts from link
                            try
                            {
                                resultArtifacts = CaptureHelper(luid.Url);
                                if (resultArtifacts == null)
                                    continue;
                            }
                                //  Handle not found resources
                            catch(ResourceNotFoundException)
                            {
                                continue;
                            }
                                //  Handle timeout resources
                            catch(ResourceTimeoutException)
                            {
                                continue;
                            }

                            //  Add the child artifact to the parent
                            ArtifactBase newArtifact = resultArtifacts[0];
                            if (!primaryContent.ChildArtifacts.Contains(newArtifact))
                            {
                                primaryContent.ChildArtifacts.Add(newArtifact);
                            }
                        }
                    }
                }

                //  Return to caller
                ArtifactBase[] retVal = new ArtifactBase[1];
                retVal[0] = primaryContent;
                return retVal;
            }

            /// <summary>
            /// Initializes a new web harvester.
            /// </summary>
            public WebHarvester(MhtmlDocument mht)
            {
                //  See note about why this object is dependent upon the document type.
                if (mht == null)
                    throw new ArgumentNullException("mht");
                //  Initialize the base url information
                LinkIdentification baseUrl = new LinkIdentification();
                baseUrl.Length = -1;
                baseUrl.StartOffset = -1;
                baseUrl.Url = mht.BaseUrl;

                m_baseHtmlAddress = baseUrl;
                m_mhtDoc = mht;
            }

            /// <summary>
            /// Queries content at specified url and returns an artifact with the
            /// applied content.
            /// </summary>
            /// <param name="webAddress">Target web address where the content can be found.</param>
            private ArtifactBase GetWebContent(Uri webAddress)
            {
                //  Production of a URI versus a plain string
                HttpWebRequest webReq = (HttpWebRequest)HttpWebRequest.Create(webAddress);

                HttpWebResponse webRes = null;
                try
                {
                    //  Obtain the response from the server
                    webRes = (HttpWebResponse)webReq.GetResponse();
                }

                    //  Unable to locate resource, most likely 404
                catch (WebException wxException)
                {
                    String nFndMessage;
                    if (wxException.Message.IndexOf("timed out") != -1)
                    {
                        nFndMessage = "Unable to find referenced resource '" + webAddress.ToString() + "' because of a timeout.  The resource might still exist but the server did not respond in the expected period of time.";
                        throw new ResourceTimeoutException(nFndMessage,webAddress,wxException);
                    }
                    else
                    {
                        //  No response at all (no server there) counts as not found
                        switch(wxException.Response == null ? HttpStatusCode.NotFound
                            : ((HttpWebResponse)wxException.Response).StatusCode)
                        {
                            case HttpStatusCode.NotFound:
                            case HttpStatusCode.InternalServerError:
                            {
                                
                                nFndMessage = "Could not find referenced resource '" + webAddress.ToString() + "'.";
                                throw new ResourceNotFoundException(nFndMessage, webAddress, wxException);
                            }
                            default:
                                throw wxException;
                        }
                    }
                }

                //  Create the required artifact from the response
                ArtifactBase retVal = m_mhtDoc.CreateArtifact(webRes);

                //  Close the web response
                webRes.Close();

                return retVal;
            }

            /// <summary>
            /// Cycle through the registered resolvers associated with this
            /// adapter class.  The results of each resolver are combined and
            /// returned to the caller.
            /// </summary>
            /// <param name="content">Content taht will be queried for links.</param>
            /// <returns></returns>
            private LinkIdentification[] ResolveLinks(TextArtifact content)
            {
                //  Create a temp queue to hold the links
                ArrayList linkHolder = new ArrayList();

                //  Call each resolver in turn
                foreach (ILinkResolver solver in LinkResolverBase.RegisteredResolvers)
                {
                    //  Resolve all the links and place em into the store
                    linkHolder.AddRange(solver.LocateReferences(content, content.Location));
                }

                return (LinkIdentification[])linkHolder.ToArray(typeof(LinkIdentification));
            }

            //  Capture the contents associated with the base html url
            public ArtifactBase[] Capture()
            {
                //  Capture helper method returns the resources it finds
                return CaptureHelper(m_baseHtmlAddress.Url);
            }

        }
    }
}
