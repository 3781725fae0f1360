using System;
using System.IO;
using System.Text;
using System.Xml;

using Pririno.MhtmlLib.IO;

namespace Pririno.MhtmlLib.IO
{
	/// <summary>
	/// Summary description for MhtmlTextReader.
	/// </summary>
	public class MhtmlTextReader
	{
		#region State Data
		/// <summary>
		/// The stream that the reader is operating on.
		/// </summary>
		Stream			m_baseStream		=	null;

		/// <summary>
		/// The reader that the class operates on.
		/// </summary>
		StreamReader	m_baseReader		=	null;

		/// <summary>
		/// Buffer for the current tokenization.
		/// </summary>
		StringBuilder	m_buffer			=	null;

		/// <summary>
		/// Depth of the current read operation.
		/// </summary>
		int				m_depth				=	0;

		/// <summary>
		/// Indication of the current state of the reader.
		/// </summary>
		ReadState		m_readState			=	ReadState.Initial;
		#endregion
	
		public MhtmlTextReader(Stream s)
		{
			m_baseStream = s;
			m_baseReader = new StreamReader(m_baseStream);
		}

		/// <summary>
		/// Reads in the next portion, called each time the reader descends a level in the 
		/// heirachy.
		/// </summary>
		public bool Read()
		{
			if(EOF == false)
			{
				m_buffer = new StringBuilder();

				//read the header.
				m_buffer.Append(this.m_baseReader.ReadLine());

				m_readState = ReadState.Interactive;
			}

			return true;
		}

		/// <summary>
		/// Reads from the current position until the end of the Node.
		/// </summary>
		/// <remarks>
		/// This reads one logical chunk at a time.  An Read() should be called to 
		/// find the next logical chunk.
		/// </remarks>
		private string ReadRelatedBlock()
		{
			StringBuilder sb = new StringBuilder();

			while(true)
			{
				sb.Append(m_baseReader.ReadLine());
				//someone is opening a new tag, so read until it closes
				if(sb[sb.Length - 1] == ';')
				{
					while(sb[sb.Length - 1] == ';')
						sb.Append(m_baseReader.ReadLine());
				}
				//we're looking at another parameter of a header, so read until the last parameter
				//is found
				else if(sb[sb.Length - 1] == '=')
				{
					while(sb[sb.Length - 1] == '=')
						sb.Append(m_baseReader.ReadLine());
				}
			}

			return "";
		}


		/// <summary>
		/// Gets a value indicating whether we have reached the end of the logical 
		/// chunk being enumerated and should stop incrementing the position.
		/// </summary>
		public bool EOF
		{
			get
			{
				return false;
			}
		}

		/// <summary>
		/// Gets the depth of the current read operation.
		/// </summary>
		public int Depth
		{
			get
			{
				return 0;
			}
		}

		/// <summary>
		/// Gets the state of the reader.
		/// </summary>
		public ReadState ReadState
		{
			get
			{
				return ReadState.Closed;
			}
		}
	}
}
