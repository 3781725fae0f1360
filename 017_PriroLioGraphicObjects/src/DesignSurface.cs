using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using System.Windows.Forms;

namespace PriroLio.GraphicObjects
{
    /// <summary>
    /// The floor plan: holds the shapes, draws them scrolled and zoomed, selects the shape under
    /// a click, drags it, and saves and loads the shapes as a .gds file. Document units are
    /// pixels at Zoom 1, so a client point maps to (point - AutoScrollPosition) / Zoom.
    /// </summary>
    public class DesignSurface : UserControl
    {
        protected GraphicObjectCollection m_DrawingObjects = new GraphicObjectCollection();
        protected GraphicObject m_SelectedObject;
        protected float m_Zoom = 1.0F;
        protected bool m_Pan;
        protected int m_Objectid;

        protected bool m_ShowGrid;
        protected float m_GridSize = 50.0F;
        protected Color m_GridColor = Color.Black;
        protected int m_GridLineWidth = 1;
        protected Color m_MarginColor = Color.Green;
        protected int m_MarginLineWidth = 1;
        protected Color m_NonPrintingAreaColor = Color.Black;
        protected Rectangle m_SurfaceBounds = new Rectangle(0, 0, 768, 640);
        protected Rectangle m_SurfaceMargins = new Rectangle(10, 10, 758, 630);

        // Document point where the current drag last was; set by a left press on a shape.
        private PointF m_DragPoint;
        private bool m_Dragging;

        public DesignSurface()
        {
            SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint |
                ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
        }

        public GraphicObjectCollection DrawingObjects
        {
            get { return m_DrawingObjects; }
        }

        public GraphicObject SelectedObject
        {
            get { return m_SelectedObject; }
            set
            {
                m_SelectedObject = value;
                Invalidate();
            }
        }

        /// <summary>
        /// Drawing scale: 2 shows every shape at twice its size.
        /// </summary>
        public float Zoom
        {
            get { return m_Zoom; }
            set
            {
                m_Zoom = value;
                Invalidate();
            }
        }

        /// <summary>
        /// While panning the host scrolls the surface itself; clicks neither select nor drag.
        /// </summary>
        public bool Pan
        {
            get { return m_Pan; }
            set { m_Pan = value; }
        }

        public int Objectid
        {
            get { return m_Objectid; }
            set { m_Objectid = value; }
        }

        public bool ShowGrid
        {
            get { return m_ShowGrid; }
            set { m_ShowGrid = value; Invalidate(); }
        }

        public float GridSize
        {
            get { return m_GridSize; }
            set { m_GridSize = value; Invalidate(); }
        }

        public Color GridColor
        {
            get { return m_GridColor; }
            set { m_GridColor = value; Invalidate(); }
        }

        public int GridLineWidth
        {
            get { return m_GridLineWidth; }
            set { m_GridLineWidth = value; Invalidate(); }
        }

        public Color MarginColor
        {
            get { return m_MarginColor; }
            set { m_MarginColor = value; Invalidate(); }
        }

        public int MarginLineWidth
        {
            get { return m_MarginLineWidth; }
            set { m_MarginLineWidth = value; Invalidate(); }
        }

        public Color NonPrintingAreaColor
        {
            get { return m_NonPrintingAreaColor; }
            set { m_NonPrintingAreaColor = value; Invalidate(); }
        }

        /// <summary>
        /// The page in document units; what lies outside it is painted NonPrintingAreaColor.
        /// </summary>
        public Rectangle SurfaceBounds
        {
            get { return m_SurfaceBounds; }
            set { m_SurfaceBounds = value; Invalidate(); }
        }

        /// <summary>
        /// The margin rectangle in document units, outlined in MarginColor.
        /// </summary>
        public Rectangle SurfaceMargins
        {
            get { return m_SurfaceMargins; }
            set { m_SurfaceMargins = value; Invalidate(); }
        }

        /// <summary>
        /// Removes one shape; the selection is left as it is.
        /// </summary>
        public void DeleteObject(GraphicObject graphic)
        {
            m_DrawingObjects.Remove(graphic);
            Invalidate();
        }

        /// <summary>
        /// Removes the selected shape. A drag goes on with the shape the program selects in its
        /// place, as a moved object is redrawn while the button is held.
        /// </summary>
        public void DeleteSelectedObject()
        {
            if (m_SelectedObject != null)
            {
                m_DrawingObjects.Remove(m_SelectedObject);
                m_SelectedObject = null;
            }
            Invalidate();
        }

        public void DeleteAllObjects()
        {
            m_DrawingObjects.Clear();
            m_SelectedObject = null;
            m_Dragging = false;
            Invalidate();
        }

        /// <summary>
        /// Writes the shapes, in drawing order, with the binary formatter.
        /// </summary>
        public void SaveToFile(string fileName)
        {
            using (FileStream stream = new FileStream(fileName, FileMode.Create, FileAccess.Write))
            {
                new BinaryFormatter().Serialize(stream, m_DrawingObjects);
            }
        }

        /// <summary>
        /// Reads a file written by SaveToFile and adds its shapes, in their order, after any
        /// already on the surface; nothing is selected afterwards.
        /// </summary>
        public void LoadFromFile(string fileName)
        {
            GraphicObjectCollection loaded;
            using (FileStream stream = new FileStream(fileName, FileMode.Open, FileAccess.Read))
            {
                loaded = (GraphicObjectCollection)new BinaryFormatter().Deserialize(stream);
            }
            m_DrawingObjects.AddRange(loaded);
            m_SelectedObject = null;
            m_Dragging = false;
            Invalidate();
        }

        private PointF ToDocument(Point client)
        {
            return new PointF(
                (client.X - AutoScrollPosition.X) / m_Zoom,
                (client.Y - AutoScrollPosition.Y) / m_Zoom);
        }

        /// <summary>
        /// A left press selects the topmost shape under the pointer (or nothing) before the
        /// MouseDown handlers run, so they read the new SelectedObject.
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            Focus();
            if (!m_Pan && e.Button == MouseButtons.Left)
            {
                PointF pt = ToDocument(e.Location);
                m_SelectedObject = m_DrawingObjects.FindObjectAtPoint(pt);
                m_DragPoint = pt;
                m_Dragging = m_SelectedObject != null;
                Invalidate();
            }
            base.OnMouseDown(e);
        }

        /// <summary>
        /// Dragging with the left button moves the selected shape by the pointer's travel before
        /// the MouseMove handlers run: a polygon by its points, any other shape by X and Y. The
        /// room is never dragged.
        /// </summary>
        protected override void OnMouseMove(MouseEventArgs e)
        {
            if (m_Dragging && !m_Pan && e.Button == MouseButtons.Left && m_SelectedObject != null
                && m_SelectedObject.Type != "ROOM")
            {
                PointF pt = ToDocument(e.Location);
                float dx = pt.X - m_DragPoint.X;
                float dy = pt.Y - m_DragPoint.Y;
                if (dx != 0 || dy != 0)
                {
                    if (m_SelectedObject.polygon)
                    {
                        PointF[] points = m_SelectedObject.pts;
                        for (int i = 0; i < points.Length; i++)
                        {
                            points[i].X += dx;
                            points[i].Y += dy;
                        }
                    }
                    else
                    {
                        m_SelectedObject.X += dx;
                        m_SelectedObject.Y += dy;
                    }
                    m_DragPoint = pt;
                    Invalidate();
                }
            }
            base.OnMouseMove(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                m_Dragging = false;
            }
            base.OnMouseUp(e);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            g.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y);

            DrawPage(g);

            m_DrawingObjects.DrawObjects(g, m_Zoom);

            if (m_SelectedObject != null && m_DrawingObjects.Contains(m_SelectedObject))
            {
                // DrawSelectedObject appends its scale after this transform, so the scroll
                // offset is given in document units.
                g.ResetTransform();
                g.TranslateTransform(AutoScrollPosition.X / m_Zoom, AutoScrollPosition.Y / m_Zoom);
                m_DrawingObjects.DrawSelectedObject(g, m_SelectedObject, m_Zoom);
            }

            base.OnPaint(e);
        }

        /// <summary>
        /// Paints what lies outside SurfaceBounds, the margin outline and, when ShowGrid is on,
        /// grid lines every GridSize units over the page.
        /// </summary>
        private void DrawPage(Graphics g)
        {
            GraphicsContainer container = g.BeginContainer();
            g.ScaleTransform(m_Zoom, m_Zoom);

            RectangleF visible = new RectangleF(
                -AutoScrollPosition.X / m_Zoom, -AutoScrollPosition.Y / m_Zoom,
                ClientSize.Width / m_Zoom, ClientSize.Height / m_Zoom);
            using (Region outside = new Region(visible))
            {
                outside.Exclude(m_SurfaceBounds);
                using (SolidBrush b = new SolidBrush(m_NonPrintingAreaColor))
                {
                    g.FillRegion(b, outside);
                }
            }

            if (m_ShowGrid && m_GridSize > 0)
            {
                using (Pen gridPen = new Pen(m_GridColor, m_GridLineWidth / m_Zoom))
                {
                    for (float x = m_SurfaceBounds.Left; x <= m_SurfaceBounds.Right; x += m_GridSize)
                    {
                        g.DrawLine(gridPen, x, m_SurfaceBounds.Top, x, m_SurfaceBounds.Bottom);
                    }
                    for (float y = m_SurfaceBounds.Top; y <= m_SurfaceBounds.Bottom; y += m_GridSize)
                    {
                        g.DrawLine(gridPen, m_SurfaceBounds.Left, y, m_SurfaceBounds.Right, y);
                    }
                }
            }

            using (Pen marginPen = new Pen(m_MarginColor, m_MarginLineWidth / m_Zoom))
            {
                g.DrawRectangle(marginPen, m_SurfaceMargins);
            }

            g.EndContainer(container);
        }
    }
}
