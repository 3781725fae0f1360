using System.Drawing;
using System.Windows.Forms;


using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Specs;
using Welvoro.Comm.Gui.WinProxy;
using Welvoro.Comm.Gui.UtilityControls;



using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Interfaces;

namespace Welvoro.Comm.Graphics.WinProxy
{
    /// <summary>
    /// Allows the drawing of 2-dimensional lines and other primitives on a Windows Forms panel control.
    /// </summary>
    public class Graphics2DWinProxy : PanelWinProxy
    {
        /// <summary>
        /// Gets a boolean value indicating whether a View object typically supports keyboard events.
        /// </summary>
        public override bool HasKeyStrokeEvents { get { return true; } }
        /// <summary>
        /// Gets a boolean value indicating whether a View object can have a label.
        /// </summary>
        public override bool CanHaveLabel { get { return false; } }
        /// <summary>
        /// Gets a boolean value indicating if the View has a visibility property.
        /// </summary>
        public override bool HasVisible { get { return true; } }
        /// <summary>
        /// Gets a value indicating whether the View has a Enabled property.
        /// </summary>
        public override bool HasEnabled { get { return true; } }
        /// <summary>
        /// Gets a boolean value indicating if the View has an expanded property.
        /// </summary>
        public override bool HasExpanded { get { return false; } }
        /// <summary>
        /// Gets a boolean value indicating if the View has a checked property.
        /// </summary>
        public override bool HasChecked { get { return false; } }
        /// <summary>
        /// Gets a boolean value indicating if the View has a select property.
        /// </summary>
        public override bool HasSelected { get { return false; } }
        /// <summary>
        /// Gets a boolean value indicating if the View has a font property.
        /// </summary>
        public override bool HasTextFont { get { return true; } }
        /// <summary>
        /// Gets a boolean value indicating if the View has a text color property.
        /// </summary>
        public override bool HasTextColor { get { return true; } }
        /// <summary>
        /// Gets a boolean value indicating if the View receives mouse events.
        /// </summary>
        public override bool HasMouseEvents { get { return true; } }
        /// <summary>
        /// Gets a boolean value indicating if the View receives mouse move events.
        /// </summary>
        public override bool HasMouseMoveEvents { get { return true; } }

        /// <summary>
        /// Constructs any windows forms objects that are required for this view object and adds any composite forms/views that
        /// are specified in the view's specification object member.
        /// </summary>
        protected override void constructControls()
        {
            base.constructControls();
            // The paint handler is only hooked when the base class has created a Panel; any other
            // control type gets no line drawing.
            if (m_control is Panel panel)
                panel.Paint += panel_Paint;
        }

        /// <summary>
        /// This view does not receive children controls, because it draws lines itself. 
        /// </summary>
        public override void Add(IControlProxy child) { }

        // Base overrides 

        /// <summary>
        /// Activates this view object based on the menu and tab panel entries in the view specification.
        /// </summary>
        public override bool ActivateElement() { return true; }

        /// <summary>
        /// Resets this view.
        /// </summary>
        public override void Reset()
        {
            base.Reset();
        }

        /// <summary>
        /// Refreshes all composite controls as well as this the top-level control for this view.
        /// </summary>
        public override void Refresh()
        {
            base.Refresh();
            // Invalidate marks the whole panel dirty and Update forces the Paint event to run
            // synchronously, so the lines are redrawn before Refresh returns.
            if (m_control is Panel glpanel)
            {
                glpanel.Invalidate();
                glpanel.Update();
            }
        }

        // Supporting Methods

        protected virtual void drawLine(System.Drawing.Graphics g, Point p1, Point p2, Color color, float width)
        {
            // A new pen is created on every call and is not disposed here.
            Pen pen = new Pen(color, width);
            // Antialiasing is set on the shared Graphics object, so it stays in effect for
            // everything else painted in the same Paint event.
            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias;
            pen.EndCap = System.Drawing.Drawing2D.LineCap.Round;
            g.DrawLine(pen, p1, p2);
        }
        /// <summary>
        /// Draws every line shape in the current document in red on each repaint. Other geometry
        /// types are skipped.
        /// </summary>
        void panel_Paint(object sender, PaintEventArgs e)
        {

            IDocumentComm idoc = null;
            // The document is read from CurrentContext only when the spec and its spec system
            // exist; otherwise nothing is drawn.
            if (ViewSpec != null && ViewSpec.SpecSystem != null)
                idoc = ViewSpec.CurrentContext.CurrentDocument;
            if (idoc == null)
                return;
            int count = idoc.Count;
            foreach (IGeometryComm c in idoc.GetCommChildren<IGeometryComm>())
            {
                if (c is IGeometryLineComm)
                {
                    IGeometryLineComm line = (IGeometryLineComm)c;
                    // Coordinates are cast to int, so fractional values are truncated toward zero,
                    // e.g. 10.9 becomes pixel 10.
                    drawLine(e.Graphics, new Point((int)line.X1.Value, (int)line.Y1.Value), new Point((int)line.X2.Value, (int)line.Y2.Value), Color.Red, (float) line.LineWidth.Value);
                }
            }
        }
    }
}
