using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using System.Windows.Forms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.UtilityControls;


namespace Welvoro.Comm.Gui.WinProxy
{
    /// <summary>
    /// Class PanelWinProxy.
    /// Implements the <see cref="Welvoro.Comm.Gui.Extensions.WinFormsProxy" />
    /// </summary>
    /// <seealso cref="Welvoro.Comm.Gui.Extensions.WinFormsProxy" />
    public class PanelWinProxy : WinFormsProxy
    {
        /// <summary>
        /// The m base panel
        /// </summary>
        protected Panel m_basePanel;

        /// <summary>
        /// Gets a value indicating whether this <see cref="PanelWinProxy" /> can have label.
        /// </summary>
        /// <value><c>true</c> if this instance can have label; otherwise, <c>false</c>.</value>
        public override bool CanHaveLabel
        {
            get
            {
                return false;
            }
        }

        /// <summary>
        /// Gets a value indicating whether [has visible].
        /// </summary>
        /// <value><c>true</c> if [has visible]; otherwise, <c>false</c>.</value>
        public override bool HasVisible
        {
            get { return true; }
        }

        /// <summary>
        /// Gets a value indicating whether [has enabled].
        /// </summary>
        /// <value><c>true</c> if [has enabled]; otherwise, <c>false</c>.</value>
        public override bool HasEnabled
        {
            get { return true; }
        }

        /// <summary>
        /// Gets a value indicating whether [has expanded].
        /// </summary>
        /// <value><c>true</c> if [has expanded]; otherwise, <c>false</c>.</value>
        public override bool HasExpanded
        {
            get { return false; }
        }

        /// <summary>
        /// Gets a value indicating whether [has checked].
        /// </summary>
        /// <value><c>true</c> if [has checked]; otherwise, <c>false</c>.</value>
        public override bool HasChecked
        {
            get { return true; }
        }

        /// <summary>
        /// Gets a value indicating whether this instance has selected.
        /// </summary>
        /// <value><c>true</c> if this instance has selected; otherwise, <c>false</c>.</value>
        public override bool HasSelected
        {
            get { return false; }
        }

        /// <summary>
        /// Gets a value indicating whether [has text font].
        /// </summary>
        /// <value><c>true</c> if [has text font]; otherwise, <c>false</c>.</value>
        public override bool HasTextFont
        {
            get { return true; }
        }

        /// <summary>
        /// Gets a value indicating whether [has text color].
        /// </summary>
        /// <value><c>true</c> if [has text color]; otherwise, <c>false</c>.</value>
        public override bool HasTextColor
        {
            get { return true; }
        }

        /// <summary>
        /// Gets a value indicating whether this instance can suspend layout updates.
        /// </summary>
        /// <value><c>true</c> if this instance can suspend layout updates; otherwise, <c>false</c>.</value>
        public override bool CanSuspendLayoutUpdates
        {
            get
            {
                return false;
            }
        }



        /// <summary>
        /// Constructs the controls.
        /// </summary>
        protected override void constructControls()
        {
            // The panel is built only when no container exists yet, so a subclass that sets
            // m_container first keeps its own. m_control falls back to the panel only if it is
            // still null.
            if (m_container == null)
            {
                m_basePanel = new ExtendedPanel();

                m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_basePanel);

                m_container = m_basePanel;

                // AutoSize stays off while children are added; DoLayout switches it on after
                // layout resumes.
                m_basePanel.AutoSize = false;

                if (m_control == null)
                {
                    m_control = m_basePanel;
                }
            }

            base.constructControls();
        }

        /// <summary>
        /// Initializes the visuals.
        /// </summary>
        protected override void initializeControls()
        {
            base.initializeControls();

            if (m_basePanel != null)
            {
                // GrowAndShrink only takes effect once AutoSize is turned on in DoLayout.
                m_basePanel.AutoSizeMode = AutoSizeMode.GrowAndShrink;

                m_basePanel.Dock = DockStyle.Fill;
            }
        }

        /// <summary>
        /// The control argument is not used; only m_basePanel changes, so nothing happens when the
        /// container came from elsewhere.
        /// </summary>
        protected override void setAutoSize(object control, bool auto)
        {
            if (m_basePanel != null)
            {
                m_basePanel.AutoSize = auto;
            }
        }

        /// <summary>
        /// Updates the docking.
        /// </summary>
        protected virtual void updateDocking()
        {
            // Only a Panel container under a PanelViewSpec is touched.
            if (ViewSpec is PanelViewSpec)
            {
                if (m_container is Panel)
                {
                    if (((PanelViewSpec)ViewSpec).ForceUndock)
                    {
                        ((Panel)m_container).Dock = DockStyle.None;
                    }
                }
            }
        }

        /// <summary>
        /// Adds the specified child.
        /// </summary>
        /// <param name="child">The child.</param>
        public override void Add(IControlProxy child)
        {
            // The child counts as uninitialized while it is being added. Code that reacts during
            // base.Add or Controls.Add sees false, and an exception here leaves it false.
            child.ViewSpec.IsInitialized = false;

            base.Add(child);

            if (m_container != null)
            {
                if (m_container is Panel)
                {

                    if (child.RawControl is Control)
                    {
                        // A top-level Form cannot be a child control; WinForms throws
                        // ArgumentException on adding one.
                        if (!(child.RawControl is Form))
                        {
                            ((Panel)m_container).Controls.Add((Control)child.RawControl);
                        }
                    }



                    // A single drop-enabled child turns AllowDrop on for the whole panel. Nothing
                    // here turns it off again.
                    if (child.ViewSpec.DropEnabled)
                    {
                        ((Panel)m_container).AllowDrop = true;
                    }
                }
            }


            child.ViewSpec.IsInitialized = true;
        }

        /// <summary>
        /// Addeds to parent.
        /// </summary>
        /// <param name="parent">The parent.</param>
        public override void AddedToParent(IControlProxy parent)
        {
            base.AddedToParent(parent);
        }

        /// <summary>
        /// Does the layout.
        /// </summary>
        public override void DoLayout()
        {
            base.DoLayout();

            if (m_basePanel != null)
            {
                // Resume first, then enable AutoSize, so the panel sizes once with all its
                // children in place.
                ControlUtilities.MonitoredResumeLayout(m_basePanel, m_suspendId);

                m_basePanel.AutoSize = true;
            }
        }
    }
}
