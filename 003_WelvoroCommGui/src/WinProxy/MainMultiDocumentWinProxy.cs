using System.Windows.Forms;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Singletons;

namespace Welvoro.Comm.Gui.WinProxy
{
    /// <summary>
    /// Main application window that hosts dockable documents in a DockableMainForm.
    /// </summary>
    public class MainMultiDocumentWinProxy : ApplicationWinProxy
    {
        private MenuStrip m_mainMenu;

        /// <summary>
        ///     Indicates whether this object has key stroke events or not.
        /// </summary>
        public override bool HasKeyStrokeEvents
        {
            get { return true; }
        }

        /// <summary>
        /// Indicates whether this object has a label.
        /// </summary>
        public override bool CanHaveLabel
        {
            get { return true; }
        }

        #region IGuiGettable Implementation

        /// <summary>
        ///     Indicates whether this object can have value of type visible.
        /// </summary>
        public override bool HasVisible
        {
            get { return true; }
        }

        /// <summary>
        ///     Indicates whether this object can have value of type enabled.
        /// </summary>
        public override bool HasEnabled
        {
            get { return true; }
        }

        /// <summary>
        ///     Indicates whether this object can have value of type expanded.
        /// </summary>
        public override bool HasExpanded
        {
            get { return false; }
        }

        /// <summary>
        ///     Indicates whether this object can have value of type checked.
        /// </summary>
        public override bool HasChecked
        {
            get { return false; }
        }

        /// <summary>
        ///     Indicates whether this object can have value of type selected.
        /// </summary>
        public override bool HasSelected
        {
            get { return true; }
        }

        /// <summary>
        ///     Indicates whether this object can have value of type text font.
        /// </summary>
        public override bool HasTextFont
        {
            get { return true; }
        }

        /// <summary>
        ///     Indicates whether this object can have value of type text color.
        /// </summary>
        public override bool HasTextColor
        {
            get { return true; }
        }

        #endregion IGuiGettable Implementation
        /// <summary>
        ///     Here you should set any controls that are visible along with any child container controls.
        /// </summary>
        // Windows Specific
        protected override void constructControls()
        {
            base.constructControls();
            // The form is both the main form and the proxy's control.
            m_mainForm = new DockableMainForm();
            m_control = m_mainForm;
        }

        /// <summary>
        ///     Update the state of the object and possibly perform some action such as executing a function if the element is
        ///     active.
        /// </summary>
        /// <returns> true if we fully handled this element, false if we should do something else with it. </returns>
        public override bool ActivateElement()
        {
            // State is reset and refreshed, then the window sized, before the base activation
            // shows or runs the form.
            Reset();
            Refresh();
            UpdateWindowSize();
            base.ActivateElement();
            return true;
        }
    }
}
