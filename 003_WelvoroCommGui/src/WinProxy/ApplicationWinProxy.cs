using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Extensions;

namespace Welvoro.Comm.Gui.WinProxy
{
    /// <summary>
    /// This WinControl object is an proxy wraper around an enhanced application Form WinForm control.
    /// </summary>
    public class ApplicationWinProxy : FormWinProxy
    {
        #region members...

        /// <summary>
        /// Only the first MenuStrip child becomes the form's main menu; Refresh assigns it to
        /// MainMenuStrip.
        /// </summary>
        MenuStrip m_mainMenu = null;

        /// <summary>
        /// Guards against subscribing the form events twice when AttachEvents is called repeatedly.
        /// </summary>
        bool m_appWinAttached = false;

        [Category("DEBUG"), Description("Debugging information.")]
        public bool IsAppWinAttached { get { return m_appWinAttached; } }

        #endregion

        #region Properties...

        public override bool HasKeyStrokeEvents { get { return true; } }

        public override bool CanHaveLabel { get { return true; } }

        public override bool HasVisible { get { return true; } }
        public override bool HasEnabled { get { return true; } }

        public override bool HasExpanded { get { return false; } }
        public override bool HasChecked { get { return false; } }
        public override bool HasSelected { get { return true; } }

        public override bool HasTextFont { get { return true; } }
        public override bool HasTextColor { get { return true; } }
        #endregion

        #region Abstract Interface methods...

        protected override void constructControls()
        {
            base.constructControls();

            m_control = m_mainForm;
        }

        protected override void initializeControls()
        {
            m_mainForm.AutoScaleMode = AutoScaleMode.Font;
            m_mainForm.Name = "MainApp";
            m_mainForm.Text = "MainApp";
        }

        public override void AttachEvents(ControlProxyMethods attacher)
        {
            base.AttachEvents(attacher);
            // Form handlers are attached only once per attach cycle; DetachEvents clears the flag
            // so a later attach can subscribe again.
            if (CanAttach() && m_appWinAttached == false)
            {
                m_appWinAttached = true;
                m_isActive = true;

                m_mainForm.VisibleChanged += MainApp_VisibleChanged;

                // Process signal from events on this control itself...
                m_mainForm.FormClosing += MainApp_FormClosing;
            }
        }

        public override void DetachEvents(ControlProxyMethods detacher)
        {
            base.DetachEvents(detacher);
            if (CanDetach() && m_appWinAttached == true)
            {
                m_appWinAttached = false;
                m_isActive = false;

                m_mainForm.VisibleChanged -= MainApp_VisibleChanged;

                // Process signal from events on this control itself...
                m_mainForm.FormClosing -= MainApp_FormClosing;
            }
        }

        #endregion

        // Menu stripes cannot be added to non-form WinControls, so we must keep track...

        protected override bool shouldWarnABoutMisMatchEvents() { return false; }

        /// <summary>
        /// A second MenuStrip falls through to the general path, and top-level children are never
        /// added to the form.
        /// </summary>
        public override void Add(IControlProxy child)
        {
            // We have to special case to add a main menu to a Form...
            if (m_control is Form)
            {
                if (child.RawControl is MenuStrip && m_mainMenu == null)
                {
                    base.Add(child);
                    m_mainMenu = (MenuStrip)child.RawControl;

                    return;
                }
            }

            // Top-level children such as other windows are skipped because they live outside this
            // form.
            if (child.IsTopLevelObject() == false) base.Add(child);
        }

        public override void Refresh()
        {
            base.Refresh();

            // Set the main menu strip is there is one...
            if (m_control is Form) ((Form)m_control).MainMenuStrip = m_mainMenu;
        }

        // We have special close logic which sends a false positive closure in the updating rawView value, so
        // we must remove it on destruction...
        public override void ForceClose()
        {
            // The closing handler is removed first so a forced close skips the save prompt and the
            // app shutdown call.
            if (m_control is Form)
            {
                ((Form)m_control).FormClosing -= MainApp_FormClosing;
                base.ForceClose();
            }
        }

        /// <summary>
        /// Closing is cancelled only when the package is modified and IsOkToRemove refuses;
        /// otherwise the application is closed out.
        /// </summary>
        void MainApp_FormClosing(object sender, FormClosingEventArgs e)
        {
            var appSpec = ((ApplicationViewSpec)ViewSpec);

            // Let the App itself know that this is happening...
            appSpec.ClosingRequestStarted(ViewSpec.CurrentContext);

            // If the package needs saving, try and save for the user...
            if (ViewSpec.CurrentContext.CurrentPackage != null)
                if (ViewSpec.CurrentContext.CurrentPackage.IsModified || ViewSpec.CurrentContext.CurrentPackage.IsPostModified)
                    if (ViewSpec.CurrentContext.CurrentPackage.IsOkToRemove(true, ViewSpec.CurrentContext) == false)
                {
                    // Setting Cancel keeps the window open, and the app is told the close request
                    // was cancelled.
                    e.Cancel = true;

                    // Let the App know that this didn't happen...
                    appSpec.ClosingRequestCancelled(ViewSpec.CurrentContext);

                    return;
                }

            // Graceful shut down...
            ViewSpec.CurrentContext.CurrentMainApplication.CloseOut(ViewSpec.CurrentContext);
        }

        public override bool ActivateElement()
        {
            // InitForm runs before the base activation so the form is prepared before it is used.
            GetExtendedForm().InitForm();
            base.ActivateElement();
            return true;
        }

        /// <summary>
        /// Order matters: the form is shown before layout and sizing, and "app is up" fires only
        /// after layout is reported complete.
        /// </summary>
        public override void LayoutIsComplete()
        {
            m_mainForm.Show();

            Layout();
            // Raised once, when it first comes up: a later layout (an editor's busy pass while
            // the user types) leaves the keyboard where it is.
            BringToFront();

            UpdateWindowSize();

            GetExtendedForm().LayoutCompleted(true);

            ((ApplicationViewSpec)this.ViewSpec).FireAppIsUp(true);

            // Taskbar visibility is applied last, after the form has been shown and laid out.
            this.GetExtendedForm().ShowInTaskbar = ((FormViewSpec)ViewSpec).ShowInTaskbar;
        }

        void MainApp_VisibleChanged(object sender, EventArgs e)
        {
            if (Visible == false){}
        }
    }
}
