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

namespace Welvoro.Comm.Graphics.WinProxy
{
    /// <summary>
    /// Panel container for graphics windows. Children are added through the base panel behavior,
    /// and initialization adds nothing beyond the base class.
    /// </summary>
    public class GraphicsWinManWinProxy : PanelWinProxy
    {
        /// <summary>
        /// Gets a boolean value indicating whether a View object typically supports keyboard events.
        /// </summary>
        public override bool HasKeyStrokeEvents { get { return true; } }
        /// <summary>
        /// Gets a boolean value indicating if the View receives mouse events.
        /// </summary>
        public override bool HasMouseEvents { get { return true; } }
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

        // Base Members 
        /// <summary>
        /// Initializes all winForms controls for this view.
        /// </summary>
        protected override void initializeControls()
        {
            base.initializeControls();
        }

        /// <summary>
        /// Adds a composite child to this view
        /// </summary>
        public override void Add(IControlProxy child)
        {
            base.Add(child);
        }
    }
}
