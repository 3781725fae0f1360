/*
 * BinaryArtifact adds nothing to ArtifactBase. ImageArtifact decodes its stream into a
 * System.Drawing Image on demand and caches it together with the VersionStream Version seen at
 * decode time; setting ImageData re-encodes an image into the stream.
 */
using System;
using System.IO;

using System.Drawing;
using System.Drawing.Imaging;

namespace Pririno.MhtmlLib.Media.Artifacts
{
	/// <summary>
	/// Artifact holding binary content.
	/// </summary>
	public class BinaryArtifact : ArtifactBase
	{
		public BinaryArtifact(System.IO.Stream contentData) : base(contentData)
		{
		}
	}

	public class ImageArtifact : BinaryArtifact
	{
		public ImageArtifact(Stream contentData) : base(contentData)
		{
		}

		private ImageDataInfo	m_imgCache = null;
		private long			m_curVersion = 0;

		public ImageDataInfo ImageData
		{
			get
			{
				// Decodes again when nothing is cached or when the stream's Version differs from
				// the one recorded at the last decode.
				if(m_imgCache == null ||
					BaseStream.Version != m_curVersion)
				{
					Image img = null;

					try
					{
						// Rewinds because the stream may have been read or written past its start.
						this.BaseStream.Position = 0;
						img = Image.FromStream(this.BaseStream);
					}
					catch(System.ArgumentException)
					{
						throw new System.BadImageFormatException("Could not convert binary data into a recognized image.");
					}

					m_imgCache = new ImageDataInfo(img, img.RawFormat);
					m_curVersion = BaseStream.Version;
				}

				return m_imgCache;
			}
			set
			{
				if(value == null)
					throw new ArgumentNullException("value");

				// Truncates before saving so no old bytes remain. m_curVersion is left as it is,
				// so the next get re-decodes if Version has changed.
				this.BaseStream.Position = 0;
				this.BaseStream.SetLength(0);
				value.Image.Save(this.BaseStream, value.ImageFormat);
				m_imgCache = value;
			}
		}
	}

	public class ImageDataInfo
	{
		public Image Image;
		public ImageFormat ImageFormat;
		public ImageDataInfo(Image imageData, ImageFormat format)
		{
			this.Image = imageData;
			this.ImageFormat = format;
		}
	}
}
