/*
 * Holds web content as a set of artifacts kept in a graph, plus its base URL, capture date, root
 * HTML artifact and a relation map. Artifacts gives a lazily built collection over the whole
 * graph. Loading and saving are handed to HttpContentAdapter and FileContentAdapter, which receive
 * this document to fill or to write. CreateArtifact turns an HTTP response into an artifact owned
 * by this document, and ToXml serializes every artifact in the collection's index order.
 */
using System;
using System.IO;
using System.Net;
using System.Xml;
using Pririno.MhtmlLib.IO;
using Pririno.MhtmlLib.Collections;
using Pririno.MhtmlLib.Media;
using Pririno.MhtmlLib.Media.Artifacts;
using Pririno.MhtmlLib.Media.Handlers;

namespace Pririno.Web.Mhtml
{
	/// <summary>
	/// Primary class for the MHTML library
	/// </summary>
    public class MhtmlDocument : ICloneable
    {
        // lazy initialization
        private ArtifactCollection m_coll = null;

        /// <summary>
        /// Single graph behind the Artifacts collection; adding or clearing through that collection
        /// changes this graph.
        /// </summary>
        internal GraphCollection m_graph = new GraphCollection();

        internal ArtifactRelationMap m_pageMap = null;

        public ArtifactCollection Artifacts
        {
            get 
            {
                // Created on first use and then reused, so every caller gets the same wrapper over
                // m_graph.
                if (m_coll == null)
                {
                    m_coll = new ArtifactCollection(
                        new CompleteArtifactView(m_graph));
                }

                return m_coll;
            }
        }

        public MhtmlDocument()
        {
            m_pageMap = new ArtifactRelationMap();
        }

        public ArtifactRelationMap RelationMap
        {
            get { return m_pageMap; }
        }

        public void Clear()
        {
            // Going through Artifacts creates the collection first if needed; m_pageMap, BaseUrl
            // and BaseHtml are left as they are.
            Artifacts.Clear();
        }

        private Uri m_baseUrl = null;
        public Uri BaseUrl
        {
            get { return m_baseUrl; }
            set { m_baseUrl = value; }
        }

        public event EventHandler ContentLoading;
        public event EventHandler ContentLoaded;

        public event EventHandler ContentSaving;
        public event EventHandler ContentSaved;


        /// <summary>
        /// Loads a URL into the current mhtmlobject.
        /// </summary>
        /// <param name="webAddress">Target to construct an mhtml from.</param>
        /// <exception cref="ArgumentNullException">Target was null.</exception>
        public void LoadFromUrl(Uri webAddress)
        {
            if (webAddress == null) throw new ArgumentNullException(
                "No address provided.");

            HttpContentAdapter adapter = new HttpContentAdapter(
                webAddress);

            // Existing artifacts are not cleared first; the adapter loads into this document as it
            // stands.
            adapter.LoadMhtml(this);
        }

        public ReferenceMode ReferenceMode
        {
            get { return ReferenceMode.ReferenceByLocation; }
            set { }
        }

        public Pririno.MhtmlLib.Media.Artifacts.ArtifactBase GetBaseHtml()
        {
            return m_baseHtml;
        }

        private DateTime m_captureDate;
        public DateTime CaptureDate
        {
            get { return m_captureDate; }
            set { m_captureDate = value; }
        }


        public ArtifactBase CreateArtifact(HttpWebResponse src)
        {
            ArtifactBase artifact = ContentHandlerBase.GetArtifact(src);

            // A null from GetArtifact is passed back as is, with no owner set.
            if (artifact != null)
            {
                artifact.Owner = this;
            }

            return artifact;
        }

        public void SaveToFile(string localPath)
        {
            FileContentAdapter adapter = new FileContentAdapter(
                localPath);

            adapter.SaveMhtml(this);
        }

        private HtmlArtifact m_baseHtml = null;
        public HtmlArtifact BaseHtml
        {
            get { return m_baseHtml; }
            set { m_baseHtml = value; }
        }

        /// <summary>
        /// Gives the document as XML: its address and capture date, and each artifact with its
        /// location, content type and bytes in base64. Clone always returns null.
        /// </summary>
        public string ToXml()
        {
            StringWriter sw = new StringWriter();
            XmlTextWriter xw = new XmlTextWriter(sw);

            xw.WriteStartElement("mhtml");
            if (BaseUrl != null)
                xw.WriteAttributeString("baseUrl", BaseUrl.ToString());
            // RoundtripKind keeps the DateTime kind: a UTC value ends in Z and a local one carries
            // its offset, while an unset date writes 0001-01-01T00:00:00.
            xw.WriteAttributeString("captureDate", XmlConvert.ToString(CaptureDate, XmlDateTimeSerializationMode.RoundtripKind));
            // Count and the indexer are read on each pass. The indexer throws
            // ArgumentOutOfRangeException outside 0 to Count-1, and this loop stays within that
            // range.
            for (int i = 0; i < Artifacts.Count; i++)
            {
                ArtifactBase artifact = Artifacts[i];
                MemoryStream data = new MemoryStream();
                // Each artifact's whole stream is buffered in memory before encoding; 3 bytes, for
                // example, become 4 base64 characters of element text.
                Utilities.CopyStream(artifact.BaseStream, data);

                xw.WriteStartElement("artifact");
                xw.WriteAttributeString("location", artifact.Location.ToString());
                xw.WriteAttributeString("contentType", artifact.ContentType);
                xw.WriteBase64(data.ToArray(), 0, (int)data.Length);
                xw.WriteEndElement();
            }
            xw.WriteEndElement();
            // Closing flushes the writer, so sw holds the complete text before ToString is called.
            xw.Close();

            return sw.ToString();
        }

        public object Clone()
        {
            return null;
        }
    }
}
