/*
 * Writes a MIME multipart message to a stream. WriteHeader and WriteHeaderParameter gather header
 * fields in a shared NameValueCollection, and FlushHeader writes them only when the next
 * WriteHeader or WriteStartBody runs, so parameters must be added right after their header.
 * WriteMessageHeader, the DictionaryEntry WriteHeader overload, WriteLine and the boundary and
 * body writers send their bytes to the stream at once. A current boundary string is set at
 * construction and replaced by BeginNestedSection; it is attached to Content-Type headers and
 * written by WriteContentStart as the part delimiter.
 */
using System;
using System.IO;
using System.Text;
using System.Collections;
using System.Collections.Specialized;
using System.Net.Mime;

namespace Pririno.MhtmlLib.IO
{
	/// <summary>
	/// Summary description for MhtmlTextWriter.
	/// </summary>
	public class MhtmlTextWriter
	{
		#region State Data
		Stream					m_dataStream		=		null;
		StreamWriter			m_dataWriter		=		null;
		/// <summary>
		/// One StreamWriter per encoding, keyed by Encoding.BodyName; every one of them writes to
		/// m_dataStream.
		/// </summary>
		Hashtable				m_encodeWriters		=		new Hashtable();
		NameValueCollection		m_headerColl		=		new NameValueCollection();
		string					m_curBoundary		=		null;
		/// <summary>
		/// Holds each boundary that was current when BeginNestedSection or OpenNestedSegment ran.
		/// </summary>
		Stack					m_nestedBoundaries	=		new Stack();
		CurrentWriteContext		m_curContext		=		CurrentWriteContext.None;
		bool					m_contentWritten	=		false;
		#endregion

		public MhtmlTextWriter(Stream s)
		{
			m_dataStream = s;
			m_dataWriter = new StreamWriter(s);
			m_curBoundary = CreateBoundaryId();
		}

		public Stream BaseStream
		{
			get
			{
				return m_dataStream;
			}
		}

		public void WriteStartDocument()
		{
			if(m_dataStream.CanWrite == false)
				throw new InvalidOperationException("Cannot write to stream.");

			// Pushes the constructor's boundary and makes a fresh one current, so parts written
			// afterwards use the new boundary.
			BeginNestedSection();
		}

		public void WriteEndDocument()
		{
			EndNestedSection();
		}

		public void WriteHeader(string headName, string headValue)
		{
			if(headName == null || headName.Trim() == String.Empty)
				throw new ArgumentNullException("headName");
			if(headValue == null || headValue.Trim() == String.Empty)
				throw new ArgumentNullException("headValue");

			// Writes out the previous header and its parameters first, so each WriteHeader starts
			// a new field.
			FlushHeader();

			// NameValueCollection keys ignore case, and adding an existing key joins the values
			// with a comma, so a repeated name yields one entry such as a,b.
			m_headerColl.Add(headName, headValue);

			//This will presumably be the only header that will aggregate
			//parameters.
			if(headName.ToLower() == "content-type")
				WriteHeaderParameter("boundary", m_curBoundary);
		}

		public void WriteHeaderParameter(string paramName, string paramValue)
		{
			if(paramName == null || paramName.Trim() == String.Empty)
				throw new ArgumentNullException("paramName");
			if(paramValue == null || paramValue.Trim() == String.Empty)
				throw new ArgumentNullException("paramValue");

			//keep stacking up the header parameters
			m_headerColl.Add(paramName, paramValue);
		}

		public void WriteMessageHeader(string name, string data)
		{
			WriteMessageHeader(new MessageHeader(name, data));
		}

		public void WriteMessageHeader(MessageHeader msgHeader)
		{
			WriteMessageHeader(msgHeader.Name, msgHeader.Value, msgHeader.Parameters);
		}

		public void WriteMessageHeader(string name, string data, params HeaderParameter[] hps)
		{
			// Writes through a buffered StreamWriter, while other methods write straight to the
			// stream, so the writer is flushed at the end to keep the order. UTF-8 without a byte
			// order mark, which would otherwise lead the message.
			StreamWriter sw = GetWriterForEncoding(new UTF8Encoding(false));
			sw.Write(name + ": " + data);

			//add the boundary to content-type headers
			if(name == "Content-Type")
			{
				// Copies the caller's parameters into a new array with the boundary last, leaving
				// the passed array unchanged.
				ArrayList paramList = (hps == null) ? new ArrayList() : new ArrayList(hps);
				paramList.Add(new HeaderParameter("boundary", CurrentBoundary));
				hps = (HeaderParameter[])paramList.ToArray(typeof(HeaderParameter));
			}

			if(hps != null && hps.Length > 0)
			{
				foreach(HeaderParameter hp in hps)
				{
					sw.Write(";\r\n");
					sw.Write("\t" + hp.Name + "=\"" + hp.Value + "\"");
				}
			}

			sw.Write("\r\n");
			sw.Flush();
		}

		public void WriteLine(string data, Encoding enc)
		{
			// Encoding.GetBytes emits no byte order mark, so the line reaches the stream as bare
			// encoded text without going through the cached writers.
			byte[] lineBin = GetEncodedData(data + "\r\n", enc);
			m_dataStream.Write(lineBin, 0, lineBin.Length);
		}

		private byte[] GetEncodedData(string s, Encoding enc)
		{
			return enc.GetBytes(s);
		}

		private StreamWriter GetWriterForEncoding(Encoding encoder)
		{
			StreamWriter sw = null;

			// A later encoding with the same BodyName reuses the writer created for the first one,
			// and so writes with that first encoding.
			if(m_encodeWriters.ContainsKey(encoder.BodyName) == false)
				m_encodeWriters.Add(encoder.BodyName,
					sw = new StreamWriter(m_dataStream, encoder));
			else
				sw = (StreamWriter)m_encodeWriters[encoder.BodyName];

			return sw;
		}

		public void BeginNestedSection()
		{
			//set the new boundary as current.
			if(m_curBoundary != null)
				m_nestedBoundaries.Push(m_curBoundary);

			m_curBoundary = "----=_NextPart_" + Guid.NewGuid();
		}

		private string CreateBoundaryId()
		{
			return "----=_NextPart_" + Guid.NewGuid() + "$pmr";
		}

		public void EndNestedSection()
		{
		}

		public void Close()
		{
			// StreamWriter.Close also closes m_dataStream; WriteMessageHeader flushes the
			// per-encoding writers each time it uses them, so nothing is left buffered in them.
			m_dataWriter.Close();
		}

		public void Flush()
		{
			m_dataWriter.Flush();
		}

		#region Context Types
		private enum CurrentWriteContext
		{
			None,
			Document,
			Header,
			Body,
		}
		#endregion

		public void OpenNestedSegment()
		{
			m_nestedBoundaries.Push(m_curBoundary);
		}

		public string CurrentBoundary
		{
			get
			{
				return m_curBoundary;
			}
		}

		public string GetNextUniqueBoundary()
		{
			return "----=_NextPart_" + Guid.NewGuid();
		}

		public void CloseNestedSegment()
		{
		}

		public void WriteStartBody()
		{
			FlushHeader();

			//write start body header.
			byte[] segmentStart = GetEncodedData("\r\n", Encoding.UTF8);
			// The empty line ends the header block; Encoding.UTF8.GetBytes adds no byte order
			// mark.
			m_dataStream.Write(segmentStart, 0, segmentStart.Length);
		}

		public void WriteEndBody()
		{
			byte[] segmentStart = GetEncodedData("\r\n", Encoding.UTF8);
			m_dataStream.Write(segmentStart, 0, segmentStart.Length);
		}

		private void FlushHeader()
		{
			StringBuilder tag = new StringBuilder();
			NameObjectCollectionBase.KeysCollection keys = m_headerColl.Keys;

			if(keys.Count != 0)
			{
				// Only the first key becomes the field name, and every later key becomes a quoted
				// parameter. For example, the keys Content-Type, boundary and charset give
				// Content-Type: multipart/related;\r\n\tboundary="B";\r\n\tcharset="utf-8"
				// followed by \r\n.
				for(int i=0; i < keys.Count; i++)
				{
					//write format like:
					//Content-Location: some header...
					//Content-Location: some header;
					//    boundary=blah
					//Content-Location: some header;
					//    boundary=blah;
					//    fred=joe;
					if(i == 0)
						tag.Append(keys[i] + ": " + m_headerColl[i]);
					else
						tag.Append(";\r\n\t" + keys[i] + "=\"" + m_headerColl[i] + "\"");
				}
				// Emptied before the bytes are written, so the next WriteHeader begins a new
				// field.
				m_headerColl.Clear();
				tag.Append("\r\n");


				byte[] headerStart = GetEncodedData(tag.ToString(), Encoding.UTF8);
				m_dataStream.Write(headerStart, 0, headerStart.Length);
			}
		}

		private void SwitchContext(CurrentWriteContext newContext)
		{
		}

		public void WriteContentStart()
		{
			// Starts a part with the delimiter line, e.g. --B\r\n for boundary B.
			byte[] boundaryBin = Encoding.UTF8.GetBytes("--" + m_curBoundary + "\r\n");
			m_dataStream.Write(boundaryBin, 0, boundaryBin.Length);
			m_contentWritten = false;
		}

		public void WriteContentEnd()
		{
			//finish content with closing boundary.
			byte[] boundaryBin = Encoding.UTF8.GetBytes("\r\n");
			m_dataStream.Write(boundaryBin, 0, boundaryBin.Length);
			m_contentWritten = false;
		}

		public void WriteHeader(string name, string value,
			params DictionaryEntry[] p)
		{
			if(m_contentWritten)
				throw new InvalidOperationException(
					"Cannot write header.  All headers must be written before any content");

			//write header for new content.
			string header = name + ": " + value;
			// Unlike in FlushHeader, these values are not quoted, and lines end with
			// Environment.NewLine instead of \r\n.
			foreach(DictionaryEntry d in p)
				header += ";" + Environment.NewLine +
					"\t" + d.Key + "=" + d.Value;

			//add the boundary to content-type headers
			if(name == "Content-Type")
				// the trailing new line ends the child's header, not to add a new line
				header += ";" + Environment.NewLine + "\tboundary=\"" +
					m_curBoundary + "\"" + Environment.NewLine;

			byte[] headerBin = Encoding.UTF8.GetBytes(header);
			m_dataStream.Write(headerBin, 0, headerBin.Length);
		}
	}
}
