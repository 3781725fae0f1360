using System;
using System.IO;
using System.Text;

namespace Pririno.MhtmlLib.Media.Artifacts
{
  public class TextArtifact : ArtifactBase
  {
    public TextArtifact(Stream contentData) : base (contentData)
    {
    }    

    public Encoding Encoding
    {
      get{
        return m_encoder;
      }
      set{
        m_encoder = value;
      }
    }

    public String CharacterSet
    {
      get
      {
        // Setting Encoding to null makes CharacterSet null too; the default is ASCII.
        if (m_encoder == null)
          return null;
        else
          return m_encoder.WebName;
      }
    }

    public override string ToString()
    {
      // Rewinding first lets repeated calls return the full text; the stream must be seekable.
      this.BaseStream.Seek(0, SeekOrigin.Begin);
      // The reader detects the encoding from a byte order mark or falls back to the Encoding
      // property, or to UTF-8 when it is null.
      StreamReader sr = m_encoder != null ? new StreamReader(this.BaseStream, m_encoder) : new StreamReader(this.BaseStream);
      return sr.ReadToEnd();
    }

    private Encoding m_encoder = Encoding.ASCII;
  }
}
