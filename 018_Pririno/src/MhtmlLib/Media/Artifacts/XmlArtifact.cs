using System;
using System.Xml;
using System.Xml.Schema;
using System.IO;

namespace Pririno.MhtmlLib.Media.Artifacts
{
  public class XmlArtifact : TextArtifact
  {
    public XmlArtifact(Stream contentData) : base(contentData)
    {
    }

    public XmlDocument Document
    {
      get{
        // m_docVersion records the stream version the cached document was built from, so the
        // document is rebuilt only when the stream version changes.
        if (m_docCache == null || BaseStream.Version != m_docVersion)
        {
          m_docCache = CreateDocument();
          m_docVersion = BaseStream.Version;
        }

        return m_docCache;
      }
    }

    public XmlSchemaCollection Schemas
    {
      get{
        return m_schemas;
      }
    }

    private XmlDocument CreateDocument()
    {
      XmlDocument doc = new XmlDocument();
      // External resolvers are disabled on the document and both readers, so DTDs and external
      // entities are never fetched.
      doc.XmlResolver = null;
      // Parsing starts from the beginning of the content, wherever the stream was left.
      BaseStream.Seek(0, SeekOrigin.Begin);
      XmlReader reader = new XmlTextReader(BaseStream);
      ((XmlTextReader)reader).XmlResolver = null;
      
      // Schemas is created in the field initializer and never set to null, so validation always
      // runs.
      if (this.Schemas != null){
        reader = new XmlValidatingReader(reader);
        ((XmlValidatingReader)reader).XmlResolver = null;
        ((XmlValidatingReader)reader).Schemas.Add(Schemas);
      }
      
      doc.Load(reader);
      return doc;
    }

    private XmlDocument m_docCache = null;
    private XmlSchemaCollection m_schemas = new XmlSchemaCollection();
    private long    m_docVersion = 0;
  }
}
