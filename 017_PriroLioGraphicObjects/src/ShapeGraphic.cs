using System;
using System.Drawing;

namespace PriroLio.GraphicObjects
{
    /// <summary>
    /// Base of the outlined shapes (rectangles, ellipses, arcs, lines, polygons): the pen colour
    /// and width of the outline, and whether and in which colour the inside is filled.
    /// </summary>
    [Serializable]
    public abstract class ShapeGraphic : GraphicObject
    {
        protected Color m_FillColor;
        protected Color m_LineColor;
        protected double m_LineWidth;
        protected bool m_Fill;

        public virtual Color FillColor
        {
            get { return m_FillColor; }
            set { m_FillColor = value; }
        }

        public virtual Color LineColor
        {
            get { return m_LineColor; }
            set { m_LineColor = value; }
        }

        /// <summary>
        /// Pen width in document units, so the outline grows with the zoom.
        /// </summary>
        public virtual double LineWidth
        {
            get { return m_LineWidth; }
            set { m_LineWidth = value; }
        }

        public virtual bool Fill
        {
            get { return m_Fill; }
            set { m_Fill = value; }
        }

        protected ShapeGraphic()
        {
            m_FillColor = Color.White;
            m_LineColor = Color.Black;
            m_LineWidth = 1;
            m_Fill = false;
        }
    }
}
