/*
 * Collects shell output into one buffer that Data drains. Text arrives either as strings through
 * WriteText or as UTF-8 bytes through Stream.Write, so the stream can be handed to writers that
 * expect a Stream. Writers and the reader lock m_pending, and each read returns the text written
 * since the previous read once. After Close, writes are dropped and CanWrite is false. Reading,
 * seeking and length are not supported.
 */
using System;
using System.IO;
using System.Text;

namespace Welvoro.Comm.Gui.UserControls
{
    /// <summary>
    /// Output of a shell: a write-only stream whose text collects until it is read through Data.
    /// </summary>
    public class ShellStream : Stream
    {
        private readonly StringBuilder m_pending = new StringBuilder();
        /// <summary>
        /// The decoder keeps state between writes, so a character whose two UTF-8 bytes arrive in
        /// separate Write calls appears when its second byte comes.
        /// </summary>
        private readonly Decoder m_decoder = Encoding.UTF8.GetDecoder();
        private bool m_closed;

        /// <summary>The text written since the last read; reading takes it.</summary>
        public string Data
        {
            get
            {
                lock (m_pending)
                {
                    // Reading and clearing under one lock means text written in between is neither
                    // lost nor returned twice.
                    string text = m_pending.ToString();
                    m_pending.Clear();
                    return text;
                }
            }
        }

        public void WriteText(string text)
        {
            lock (m_pending)
            {
                if (!m_closed)
                    m_pending.Append(text);
            }
        }

        public override void Write(byte[] buffer, int offset, int count)
        {
            char[] chars = new char[m_decoder.GetCharCount(buffer, offset, count)];
            m_decoder.GetChars(buffer, offset, count, chars, 0);
            WriteText(new string(chars));
        }

        public override void Close()
        {
            m_closed = true;
            base.Close();
        }

        public override bool CanRead => false;
        public override bool CanSeek => false;
        public override bool CanWrite => !m_closed;
        public override long Length => throw new NotSupportedException();
        public override long Position { get { throw new NotSupportedException(); } set { throw new NotSupportedException(); } }
        public override void Flush() { }
        public override int Read(byte[] buffer, int offset, int count) { throw new NotSupportedException(); }
        public override long Seek(long offset, SeekOrigin origin) { throw new NotSupportedException(); }
        public override void SetLength(long value) { throw new NotSupportedException(); }
    }
}
