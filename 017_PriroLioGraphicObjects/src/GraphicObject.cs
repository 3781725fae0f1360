/*
 * Defines the state that every drawable shape shares and that the collection relies on. Position
 * and size are each kept twice, as rounded integers and as floats, along with a rotation about the
 * top-left corner, an AutoSize flag, and tags the collection reads to choose the selection outline
 * and to skip grid items when hit testing. Subclasses supply Draw, and the collection sets
 * Container when an object is added or inserted. The double X, Y, Width and Height setters write
 * both copies, while the Point and Size overloads of SetPosition and SetSize write only the
 * integer copy; the getters reconcile the two.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using Microsoft.VisualBasic;

namespace PriroLio.GraphicObjects
{
    [Serializable]
    public abstract class GraphicObject
    {
        protected Point m_Position;
        /// <summary>
        /// Not serialized, so after a round trip this is zero and X and Y fall back to the integer
        /// position, losing any fraction.
        /// </summary>
        [NonSerialized]
        protected PointF m_Positionf; 

        /// <summary>
        /// Polygon outline used by HitTest(PointF) and by the selection drawing when polygon is
        /// true; it is not derived from position or size.
        /// </summary>
        protected PointF[] m_pointF;

        protected Size m_Size;
        /// <summary>
        /// Also skipped by serialization, so after a round trip Width and Height report the integer
        /// size.
        /// </summary>
        [NonSerialized]
        protected SizeF m_Sizef;

        protected float m_Rotation;
        protected bool m_AutoSize;

        /// <summary>
        /// Back reference to the owning collection; EmbeddedImageGraphic reads its resolution when
        /// auto-sizing.
        /// </summary>
        protected GraphicObjectCollection m_Container;

        protected string m_name;
        protected int m_count;
        protected int m_num;
        /// <summary>
        /// The collection compares this tag with GRID and BGRID to skip items in FindObjectAtPoint,
        /// and with SELECT and SELECT2 to skip the rectangular selection outline.
        /// </summary>
        protected string m_type;

        /// <summary>
        /// polygon, circle and line choose the selection outline: the pts polygon, an ellipse, or a
        /// 4-unit band around a line of zero width or zero height.
        /// </summary>
        protected bool m_polygon;
        protected bool m_circle;
        protected bool m_line;

        protected double m_endy;

        public abstract void Draw(Graphics g);

        public GraphicObjectCollection Container
        {
            get { return m_Container; }
            set { m_Container = value; }
        }

        public double endY
        {
            get { return m_endy; }
            set { m_endy = value; }
        }

        public virtual string Name
        {
            get { return m_name; }

            set { m_name = value; }
        }

        public virtual int Count
        {
            get { return m_count; }
            set { m_count = value; }
        }

        public virtual int num
        {
            get { return m_num; }
            set { m_num = value; }
        }

        public virtual string Type
        {
            get { return m_type; }
            set { m_type = value; }
        }

        public virtual bool AutoSize
        {
            get { return m_AutoSize; }
            set
            {
                if (value != m_AutoSize)
                {
                    m_AutoSize = value;
                }
            }
        }

        public virtual double X
        {
            // The float copy is returned only while it rounds to the integer one; once
            // SetPosition(Point) has moved only the integer, the integer is returned. Setting X =
            // 10.4 stores 10.4 and 10, and the getter returns 10.4. A later SetPosition(new
            // Point(7, 3)) leaves the float at 10.4, so 7 differs from 10 and X returns 7.
            get
            {
                if (m_Position.X != Math.Round(m_Positionf.X))
                {
                    return m_Position.X;
                }
                else
                {
                    return m_Positionf.X;
                }
            }
            set
            {
                m_Positionf.X = (float)value;
                // checked makes a value beyond int range throw OverflowException, after the float
                // copy has already been written.
                m_Position.X = checked((int)Math.Round(value));
            }
        }

        public virtual bool polygon
        {
            get { return m_polygon; }
            set { m_polygon = value; }
        }

        public virtual bool line
        {
            get { return m_line; }
            set { m_line = value; }
        }

        public virtual bool circle
        {
            get { return m_circle; }
            set { m_circle = value; }
        }

        public virtual double Y
        {
            get
            {
                if (m_Position.Y != Math.Round(m_Positionf.Y))
                {
                    return m_Position.Y;
                }
                else
                {
                    return m_Positionf.Y;
                }
            }
            set
            {
                m_Positionf.Y = (float)value;
                m_Position.Y = checked((int)Math.Round(value));
            }
        }

        public virtual PointF[] pts
        {
            get { return m_pointF; }
            set { m_pointF = value; }
        }

        public virtual float Rotation
        {
            get { return m_Rotation; }
            set
            {   
                // Accepts -360 to 360 inclusive; any other value throws and keeps the previous
                // rotation.
                if (Math.Abs(value) <= 360.0F)
                {                
                    m_Rotation = value;
                }
                else
                {
                    throw new ArgumentOutOfRangeException(
                        "Rotation", "Rotation must be between -360.0 and 360.0");
                }
            }
                
        }

        public virtual double Height
        {
            // Follows the same rule as X: the float height is returned only while it rounds to the
            // integer one, which SetSize(Size) may have changed on its own.
            get
            {
                if (m_Size.Height != Math.Round(m_Sizef.Height))
                {
                    return m_Size.Height;
                }
                else
                {
                    return m_Sizef.Height;
                }
            }
            set
            {
                // Here the integer is written first, so an OverflowException leaves both copies
                // unchanged.
                m_Size.Height = checked((int)Math.Round(value));
                m_Sizef.Height = (float)value;
            }
        }

        public virtual double Width
        {
            get
            {
                if (m_Size.Width != Math.Round(m_Sizef.Width))
                {
                    return m_Size.Width;
                }
                else
                {
                    return m_Sizef.Width;
                }
            }
            set
            {
                m_Size.Width = checked((int)Math.Round(value));
                m_Sizef.Width = (float)value;
            }
        }

        public virtual bool HitTest(PointF pt)
        {
            GraphicsPath path = new GraphicsPath();
            Matrix myMatrix = new Matrix();

            // Polygon objects are tested against pts as stored, without the rotation applied to
            // the box.
            if (this.polygon)
            {
                path.AddPolygon(this.pts);
            }
            else
            {
                path.AddRectangle(
                    new RectangleF(
                        (float)this.X,
                        (float)this.Y,
                        (float)this.Width,
                        (float)this.Height
                    )
                );

                if (this.Rotation != 0f)
                {
                    myMatrix.RotateAt(this.Rotation, new PointF((float)this.X, (float)this.Y), MatrixOrder.Append);
                }

                path.Transform(myMatrix);
            }

            return path.IsVisible(pt);
        }

        /// <summary>
        /// Returns true only when rect wholly contains the bounding box of the rotated,
        /// integer-rounded box; pts are ignored here. A 10 by 10 object at (0,0) rotated 90 degrees
        /// has corners (0,0), (0,10), (-10,10) and (-10,0), so rect must cover (-10,0,10,10).
        /// </summary>
        public virtual bool HitTest(Rectangle rect)
        {
            GraphicsPath path = new GraphicsPath();
            Matrix myMatrix = new Matrix();

            path.AddRectangle(
                checked(new Rectangle(
                    (int)Math.Round(this.X),
                    (int)Math.Round(this.Y),
                    (int)Math.Round(this.Width),
                    (int)Math.Round(this.Height)
                ))
            );

            if (this.Rotation != 0f)
            {
                myMatrix.RotateAt(this.Rotation, new PointF((float)this.X, (float)this.Y), MatrixOrder.Append);
            }

            path.Transform(myMatrix);

            Rectangle pathRect = Rectangle.Round(path.GetBounds());

            return rect.Contains(pathRect);
        }

        protected GraphicObject()
        {
            m_Position = new Point(0, 0);
            m_Positionf = new PointF(0, 0);
            // Default triangle outline, used until a caller assigns pts.
            m_pointF = new PointF[3] { new PointF(100, 100), new PointF(200, 100), new PointF(150, 150) };
            m_Size = new Size(0, 0);
            m_Sizef = new SizeF(0, 0);
            m_Rotation = 0;
            // Objects start auto-sized; constructors that take a size switch this off.
            m_AutoSize = true;
            m_polygon = false;
            m_circle = false;
            m_line = false;
            m_endy = 0;
        }

        protected GraphicObject(Point graphicPosition) : this()
        {
            this.SetPosition(graphicPosition);
        }

        protected GraphicObject(int posX, int posY) : this(new Point(posX, posY))
        {
        }

        protected GraphicObject(Point graphicPosition, Size graphicSize) : this(graphicPosition)
        {
            this.SetSize(graphicSize);
            this.AutoSize = false;
        }

        protected GraphicObject(int posX, int posY, Size graphicSize) : this(new Point(posX, posY), graphicSize)
        {
        }

        protected GraphicObject(int posX, int posY, int width, int height) : this(new Point(posX, posY), new Size(width, height))
        {
        }

        protected GraphicObject(Point graphicPosition, float Rotation) : this()
        {
            this.SetPosition(graphicPosition);
            this.Rotation = Rotation;
        }

        protected GraphicObject(int posX, int posY, float Rotation) : this(new Point(posX, posY), Rotation)
        {
        }

        protected GraphicObject(Point graphicPosition, Size graphicSize, float Rotation) : this(graphicPosition, Rotation)
        {
            this.SetSize(graphicSize);
            this.AutoSize = false;
        }

        protected GraphicObject(int posX, int posY, Size graphicSize, float Rotation) : this(new Point(posX, posY), graphicSize, Rotation)
        {
        }

        protected GraphicObject(int posX, int posY, int width, int height, float Rotation) : this(new Point(posX, posY), new Size(width, height), Rotation)
        {
        }

        public virtual Point GetPosition()
        {
            // Reports only the integer position, so a fractional X or Y comes back rounded.
            return new Point(this.m_Position.X, this.m_Position.Y);
        }

        public virtual void SetPosition(Point Value)
        {
            // Writes only the integer position; the float copy keeps its old value, and the X and
            // Y getters detect the mismatch.
            this.m_Position = new Point(Value.X, Value.Y);
        }

        public virtual void SetPosition(PointF Value)
        {
            this.X = Value.X;
            this.Y = Value.Y;
            this.m_Positionf = new PointF(Value.X, Value.Y);
        }

        public virtual void SetSize(Size Value)
        {
            // Like SetPosition(Point), this changes only the integer size.
            this.m_Size = new Size(Value.Width, Value.Height);
        }

        public virtual void SetSize(SizeF Value)
        {
            // Math.Round rounds halves to even, so a width of 2.5 becomes 2 and 3.5 becomes 4.
            this.m_Size = new Size((int)Math.Round(Value.Width), (int)Math.Round(Value.Height));
            this.m_Sizef = Value;
        }

        public virtual Size GetSize()
        {
            return new Size(this.m_Size.Width, this.m_Size.Height);
        }
    }
}
