/*
 * Panel view spec for a 2D graphics window that keeps pen colour and width as state properties and
 * repaints its control in response to command events. Repainting is suspended while an open is in
 * progress and resumes when the open completes.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers; 
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Commands; 
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs; 

namespace Welvoro.Comm.Graphics.ViewSpecs
{
    public class Graphics2DViewSpec : PanelViewSpec
    {
        protected Color m_penColor;
        protected float m_penWidth;
        /// <summary>
        /// Set while an open is in progress and read through NoDrawing, so that PropertyChange
        /// events skip the repaint.
        /// </summary>
        private bool m_noDraw;

        [StatePropertyAttribute(FieldTypes.Text),
            CategoryAttribute("Graphics2DViewSpec"),
            DescriptionAttribute("This is the pen color.")]
        public virtual Color PenColor
        {
            get { return m_penColor; }
            set { m_penColor = value; }
        }

        [StatePropertyAttribute(FieldTypes.Float),
            CategoryAttribute("Graphics2DViewSpec"),
            DescriptionAttribute("This is the pen width.")]
        public virtual float PenWidth
        {
            get { return m_penWidth; }
            set { m_penWidth = value; }
        }

        public virtual bool NoDrawing
        {
            get { return m_noDraw; }
            set { m_noDraw = value; }
        }

        public Graphics2DViewSpec()
        {
            // Tags this spec with the Graphics2DWin control type, which the base class keeps in
            // m_type.
            m_type = ControlTypes.Graphics2DWin; 
        }

        public override void Rebuild(ICommContext context, bool recurse)
        {
            base.Rebuild(context, recurse);
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // The base handler runs first, so the drawing changes below follow whatever the base
            // class does with the same event.
            base.HandleCommandEvent(sender, args);

            // OpenStart suppresses drawing and OpenEnd resumes it with one refresh. If OpenEnd
            // never arrives, drawing stays off.
            if (args.CommandName == "OpenCommandEvent")
            {
                Dictionary<string, object> data = args.Data;
                if (data != null && data.ContainsKey("OpenStatus"))
                {
                    OpenStatus openStatus = (OpenStatus)data["OpenStatus"];

                    // Status values other than OpenStart and OpenEnd leave the flag unchanged.
                    if (openStatus == OpenStatus.OpenStart)
                    {
                        m_noDraw = true;
                    }
                    else if (openStatus == OpenStatus.OpenEnd)
                    {
                        m_noDraw = false;
                        m_control.Refresh();
                    }
                }
            }
            else if (args.CommandName == "PropertyChange")
            {
                // Property changes repaint immediately unless an open has suppressed drawing; the
                // single refresh at OpenEnd covers changes made during the open.
                if (!NoDrawing)
                    m_control.Refresh();
            }
        }
    }
}
