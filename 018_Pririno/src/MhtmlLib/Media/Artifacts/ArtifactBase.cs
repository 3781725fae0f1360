/*
 * Base for media artifacts. It wraps the content stream in a VersionStream, keeps a location Uri
 * and a media type that falls back to application/octet-stream, and links to an owning
 * MhtmlDocument. The relation properties need Owner to be set and otherwise throw
 * InvalidOperationException; ChildArtifacts builds a view over the owner's graph the first time it
 * is read.
 */
using System;
using System.IO;
using System.Security.Cryptography;

namespace Pririno.MhtmlLib.Media.Artifacts
{
	/// <summary>
	/// Encapsulates a stream of generic media content.
	/// </summary>
	public abstract class ArtifactBase
	{
		#region Class Data
		private const string		DefaultMediaType				= "application/octet-stream";
		#endregion
		#region Instance Data
		private Uri					m_location				= null;
		private string				m_mediaType				= ArtifactBase.DefaultMediaType;
		private Pririno.Web.Mhtml.VersionStream		m_contentData			= null;
		#endregion

		#region Constructors
		/// <summary>
		/// Creates a instance of a new Artifact from the specified stream.
		/// </summary>
		/// <param name="data"></param>
		public ArtifactBase(Stream data)
		{
			// Rejected before wrapping, so BaseStream is never null.
			if(data == null) throw new ArgumentNullException("data");

			m_contentData = new Pririno.Web.Mhtml.VersionStream(data, true);
		}
		#endregion

		#region State Data
		private Pririno.Web.Mhtml.MhtmlDocument m_owner = null;
		private Collections.ArtifactCollection m_parents = null;
		private Collections.ArtifactCollection m_parentColl = null;
		private Collections.ArtifactCollection m_children = null;
		#endregion

		public Collections.ArtifactCollection ParentArtifacts
		{
			get
			{
				if(Owner == null)
					throw new InvalidOperationException("No document context is defined.");

				return m_parentColl;
			}
		}

		public Collections.ArtifactCollection ChildArtifacts
		{
			get
			{
				if(Owner == null)
					throw new InvalidOperationException("No document context is defined.");

				// Built from the owner on first access and then cached, so changing Owner
				// afterwards leaves the view on the first owner's graph.
				if(m_coll == null)
					m_coll = new Pririno.MhtmlLib.Collections.ArtifactCollection(new Pririno.MhtmlLib.Collections.ChildrenArtifactView(this.m_owner.m_graph, this));

				return m_coll;
			}
		}
		Collections.ArtifactCollection m_coll = null;

		#region Data Access
		public Pririno.Web.Mhtml.MhtmlDocument Owner
		{
			get
			{
				return m_owner;
			}
			set
			{
				if(m_owner != value)
				{
					m_owner = value;
				}
			}
		}

		public long DataSize
		{
			get
			{
				// Read from the stream on each call, so it reflects later writes.
				return m_contentData.Length;
			}
		}

		public Pririno.Web.Mhtml.VersionStream BaseStream
		{
			get
			{
				return m_contentData;
			}
		}

		public Uri Location
		{
			get
			{
				return m_location;
			}
			set
			{
				// Once set, Location stays non-null; it is null only until first assigned.
				if(value == null)
					throw new ArgumentNullException("value");

				m_location = value;
			}
		}
		
		public string ContentType
		{
			get
			{
				return m_mediaType;
			}
			set
			{
				// Null, empty or whitespace resets the type to the default, e.g. " " becomes
				// application/octet-stream.
				if(value == null || value.Trim() == String.Empty)
					value = DefaultMediaType;

				m_mediaType = value;
			}
		}
		#endregion
	}
}
