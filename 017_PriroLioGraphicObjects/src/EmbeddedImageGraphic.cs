/*
 * Holds an Image and draws it stretched to the object's box, rotated about its top-left corner.
 * Its constructors mirror the ellipse's: a position, an optional size that turns AutoSize off, an
 * optional rotation, and the starting image last. While AutoSize is on, Draw resizes the object
 * from the picture's physical size and the resolution of the owning collection. The object must
 * therefore be added through Add or Insert before it is drawn.
 */
using System;
using System.Drawing;

namespace PriroLio.GraphicObjects
{
    [Serializable]
    public class EmbeddedImageGraphic : ImageGraphic
    {
        /// <summary>
        /// This may be null; Draw then draws nothing and leaves the size as it is.
        /// </summary>
        protected Image m_Image;

        public Image Image
        {
            get { return m_Image; }
            set { m_Image = value; }
        }

        public EmbeddedImageGraphic() { }

        public EmbeddedImageGraphic(Point graphicPosition, Image startingImage) : this()
        {
            this.SetPosition(graphicPosition);
            this.Image = startingImage;
        }

        public EmbeddedImageGraphic(int posX, int posY, Image startingImage) : this(new Point(posX, posY), startingImage)
        {
        }

        public EmbeddedImageGraphic(Point graphicPosition, Size graphicSize, Image startingImage) : this(graphicPosition, startingImage)
        {
            this.SetSize(graphicSize);
            this.AutoSize = false;
        }

        public EmbeddedImageGraphic(int posX, int posY, Size graphicSize, Image startingImage) : this(new Point(posX, posY), graphicSize, startingImage)
        {
        }

        public EmbeddedImageGraphic(int posX, int posY, int width, int height, Image startingImage) : this(new Point(posX, posY), new Size(width, height), startingImage)
        {
        }

        public EmbeddedImageGraphic(Point graphicPosition, float Rotation, Image startingImage) : this(graphicPosition, startingImage)
        {
            this.Rotation = Rotation;
        }

        public EmbeddedImageGraphic(int posX, int posY, float Rotation, Image startingImage) : this(new Point(posX, posY), Rotation, startingImage)
        {
        }

        public EmbeddedImageGraphic(Point graphicPosition, Size graphicSize, float Rotation, Image startingImage) : this(graphicPosition, Rotation, startingImage)
        {
            this.SetSize(graphicSize);
            this.AutoSize = false;
        }

        public EmbeddedImageGraphic(int posX, int posY, Size graphicSize, float Rotation, Image startingImage) : this(new Point(posX, posY), graphicSize, Rotation, startingImage)
        {
        }

        public EmbeddedImageGraphic(int posX, int posY, int width, int height, float Rotation, Image startingImage) : this(new Point(posX, posY), new Size(width, height), Rotation, startingImage)
        {
        }

        /// <summary>
        /// Fulfils ImageGraphic's contract by returning the stored picture, null included.
        /// </summary>
        public override Image GetImage()
        {
            return this.Image;
        }

        public override void Draw(Graphics g)
        {
            System.Drawing.Drawing2D.GraphicsContainer container = g.BeginContainer();
            System.Drawing.Drawing2D.Matrix m = g.Transform;
            if (this.m_Rotation != 0f)
            {
                m.RotateAt(
                    this.m_Rotation,
                    new PointF((float)this.X, (float)this.Y),
                    System.Drawing.Drawing2D.MatrixOrder.Append);
                g.Transform = m;
            }

            if (this.m_Image != null)
            {
                // Width and Height are recomputed on every Draw while AutoSize holds, so a size
                // set directly is overwritten until AutoSize is turned off.
                if (this.AutoSize)
                {
                    // Pixels divided by dots per inch give inches, and inches times the
                    // container's resolution give units. For example, a 300-pixel-wide image at
                    // 150 dpi in a 72-dpi collection becomes 300 / 150 * 72 = 144 wide. Container
                    // must not be null here.
                    object xscale = this.m_Image.Width / this.m_Image.HorizontalResolution * this.Container.HorizontalResolution;
                    object yscale = this.m_Image.Height / this.m_Image.VerticalResolution * this.Container.VerticalResolution;
                    this.Height = Convert.ToDouble(yscale);
                    this.Width = Convert.ToDouble(xscale);
                }

                // checked makes a rounded edge outside int range throw OverflowException instead
                // of wrapping.
                g.DrawImage(
                    this.m_Image,
                    checked(new Rectangle(
                        (int)Math.Round(this.X),
                        (int)Math.Round(this.Y),
                        (int)Math.Round(this.Width),
                        (int)Math.Round(this.Height))));
            }

            g.EndContainer(container);
        }
    }
}
