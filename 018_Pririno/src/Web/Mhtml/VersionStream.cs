/*
 * Wraps a private MemoryStream and counts writes in Version, so a reader such as a cached parse
 * can tell whether the content has changed since it last looked. Reads, seeks, length and the
 * capability flags all pass through to the memory stream.
 */
using System;
using System.IO;
using Pririno.MhtmlLib;

namespace Pririno.Web.Mhtml
{
  public class VersionStream : Stream
  {
    public VersionStream(Stream baseStream) : this(baseStream, false)
    {
    }

    public VersionStream(Stream baseStream, bool makeCopy)
    {
      // Passes the given stream and the private memory stream to Utilities.CopyStream; every later
      // operation works on the memory stream, not on baseStream.
      Utilities.CopyStream(baseStream, m_baseStream);
    }

    /// <summary>
    /// Version starts at 0 and only grows, so a changed value means a write has happened.
    /// </summary>
    public long Version{
      get{
        return m_curVersion;
      }
    }

    public override void WriteByte(byte value){
      base.WriteByte(value);
      m_curVersion++;
    }

    public override long Seek(long offset, System.IO.SeekOrigin origin) {
      return m_baseStream.Seek(offset, origin);
    }

    public override long Position
    {
      get {
        return m_baseStream.Position;
      }
      set {
        m_baseStream.Position = value;
      }
    }

    public override void SetLength(long value) {
      m_baseStream.SetLength(value);
    }

    /// <summary>
    /// Version rises by one for each Write call, whatever the byte count.
    /// </summary>
    public override void Write(byte[] buffer, int offset, int count)
    {
      m_baseStream.Write(buffer, offset, count);
      m_curVersion++;
    }

    public override int Read(byte[] buffer, int offset, int count)
    {
      return m_baseStream.Read(buffer, offset, count);
    }

    public override bool CanRead{
      get{
        return m_baseStream.CanRead;
      }
    }    

    public override void Flush() {
      m_baseStream.Flush();
    }

    public override long Length {
      get {
        return m_baseStream.Length;
      }
    }

    public override bool CanWrite{
      get{
        return m_baseStream.CanWrite;
      }
    }

    public override bool CanSeek{
      get{
        return m_baseStream.CanSeek;
      }
    }

    private long m_curVersion = 0;
    private System.IO.Stream m_baseStream = new MemoryStream();
  }
}
