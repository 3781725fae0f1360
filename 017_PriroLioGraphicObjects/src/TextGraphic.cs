using System;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace PriroLio.GraphicObjects
{
    /// <summary>
    /// A label drawn with its top-left corner at X, Y and rotated about that corner. It has no
    /// size, so a click on it goes through to the shape beneath.
    /// </summary>
    [Serializable]
    public class TextGraphic : GraphicObject
    {
        protected string m_Text;
        protected Font m_Font;
        protected Color m_TextColor;

        public TextGraphic()
        {
            m_Text = "";
            m_Font = new Font(FontFamily.GenericSansSerif, 8);
            m_TextColor = Color.Black;
        }

        public TextGraphic(Point graphicPosition, string text, Font font, Color textColor) : this()
        {
            SetPosition(graphicPosition);
            m_Text = text;
            m_Font = font;
            m_TextColor = textColor;
        }

        public TextGraphic(int posX, int posY, string text, Font font, Color textColor)
            : this(new Point(posX, posY), text, font, textColor)
        {
        }

        public override void Draw(Graphics g)
        {
            GraphicsContainer containerMain = g.BeginContainer();
            Matrix myMatrix = g.Transform;

            if (Rotation != 0)
            {
                myMatrix.RotateAt(Rotation, new PointF((float)X, (float)Y), MatrixOrder.Append);
                g.Transform = myMatrix;
            }

            g.DrawString(m_Text, m_Font, new SolidBrush(m_TextColor), (float)X, (float)Y);

            g.EndContainer(containerMain);
        }
    }
}
