using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.UtilityControls;


namespace Welvoro.Comm.Gui.WinProxy
{
    /// <summary>
    /// Class PreferenceDialogWinProxy.
    /// Implements the <see cref="Welvoro.Comm.Gui.Extensions.WinFormsProxy" />
    /// </summary>
    /// <seealso cref="Welvoro.Comm.Gui.Extensions.WinFormsProxy" />
    public class PreferenceDialogWinProxy : WinFormsProxy
    {
        /// <summary>
        /// My preference paths
        /// </summary>
        List<string> m_preferencePaths;
        /// <summary>
        /// The m prefs
        /// </summary>
        PreferencesDialog m_prefDiag = new PreferencesDialog();
        /// <summary>
        /// Determines whether [is preference dialog attached].
        /// </summary>
        private bool m_isPrefDialogAttached = false;
        /// <summary>
        /// Determines whether [is preference dialog attached].
        /// </summary>
        [Category("DEBUG")]
        [Description("Debugging information.")]
        public bool IsPreferenceDialogAttached
        {
            get
            {
                return m_isPrefDialogAttached;
            }
        }

        /// <summary>
        /// Gets a value indicating whether this <see cref="PreferenceDialogWinProxy" /> can have label.
        /// </summary>
        /// <value><c>true</c> if this instance can have label; otherwise, <c>false</c>.</value>
        public override bool CanHaveLabel
        {
            get { return true; }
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
            get { return true; }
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
        /// Gets a value indicating whether [has automatic size].
        /// </summary>
        /// <value><c>true</c> if [has automatic size]; otherwise, <c>false</c>.</value>
        public override bool HasAutoSize
        {
            get
            {
                return true;
            }
        }


        /// <summary>
        /// Initializes a new instance of the <see cref="PreferenceDialogWinProxy"/> class.
        /// </summary>
        public PreferenceDialogWinProxy()
        {
            m_preferencePaths = new List<string>();
        }



        /// <summary>
        /// The dialog is a window of its own, so its parent does not take it as a child control.
        /// </summary>
        public override bool IsTopLevelObject()
        {
            return true;
        }

        /// <summary>
        /// Constructs the controls.
        /// </summary>
        protected override void constructControls()
        {
            // The dialog is built only when there is no addable object. Dialog, container and
            // control are then one instance, replacing the one created at field initialization.
            if (this.GetAddableObject() == null)
            {
                m_control = m_container = m_prefDiag = new PreferencesDialog();
                m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_prefDiag);
                // Opacity 0 keeps the dialog invisible until ActivateElement places it and sets
                // Opacity to 1.
                m_prefDiag.Opacity = 0;
            }

            base.constructControls();
        }

        /// <summary>
        /// Initializes the visuals.
        /// </summary>
        protected override void initializeControls()
        {
            base.initializeControls();
        }

        /// <summary>
        /// Adds the specified child.
        /// </summary>
        /// <param name="child">The child.</param>
        public override void Add(IControlProxy child)
        {
            base.Add(child);
        }

        /// <summary>
        /// Attaches the events.
        /// </summary>
        /// <param name="attacher">The attacher.</param>
        public override void AttachEvents(ControlProxyMethods attacher)
        {
            base.AttachEvents(attacher);

            if (CanAttach())
            {
                // The flag keeps repeated AttachEvents calls from subscribing twice. Otherwise
                // Apply would apply values twice per click.
                if (!m_isPrefDialogAttached)
                {
                    m_isPrefDialogAttached = true;
                    m_isActive = true;
                    // The addable object must be a PreferencesDialog; any other type throws
                    // InvalidCastException here.
                    PreferencesDialog prefDialog = (PreferencesDialog)this.GetAddableObject();

                    prefDialog.FormClosed += new FormClosedEventHandler(prefs_FormClosed);
                    prefDialog.OnSelectedPreferenceGroup += new SelectedPreferenceGroup(prefs_OnSelectedPreferenceGroup);
                    prefDialog.OnApplyPreferences += new ApplyPreferences(prefs_OnApplyPreferences);
                }
            }
        }

        /// <summary>
        /// Detaches the events.
        /// </summary>
        /// <param name="detacher">The detacher.</param>
        public override void DetachEvents(ControlProxyMethods detacher)
        {
            base.DetachEvents(detacher);

            if (CanDetach())
            {
                if (m_isPrefDialogAttached)
                {
                    m_isPrefDialogAttached = false;
                    m_isActive = false;
                    PreferencesDialog prefDialog = (PreferencesDialog)this.GetAddableObject();

                    prefDialog.FormClosed -= new FormClosedEventHandler(prefs_FormClosed);
                    prefDialog.OnSelectedPreferenceGroup -= new SelectedPreferenceGroup(prefs_OnSelectedPreferenceGroup);
                    prefDialog.OnApplyPreferences -= new ApplyPreferences(prefs_OnApplyPreferences);
                }
            }
        }

        /// <summary>
        /// Activates the element.
        /// </summary>
        /// <returns><c>true</c> if successful, <c>false</c> otherwise.</returns>
        public override bool ActivateElement()
        {
            PreferencesDialog prefDialog = (PreferencesDialog)this.GetAddableObject();

            // A null or disposed dialog is skipped, but the method still returns true.
            if (prefDialog != null && !(prefDialog.IsDisposed))
            {
                // IsOpened separates the first opening, which sets owner, placement and opacity,
                // from later calls that only re-show and focus. prefs_FormClosed clears it again.
                if (!(((PreferenceDialogViewSpec)this.ViewSpec).IsOpened))
                {
                    ((PreferenceDialogViewSpec)this.ViewSpec).IsOpened = true;

                    ApplicationViewSpec appSpec = (ApplicationViewSpec)ViewSpec.CurrentContext.CurrentMainApplication.AppSpec;

                    if (appSpec.ControlProxy is IForm)
                    {
                        // An owned form stays above its owner and minimizes with it, so the dialog
                        // cannot fall behind the active window.
                        prefDialog.Owner = (Form)((IForm)appSpec.ControlProxy).GetActiveForm();
                    }

                    // The dialog is placed before Show, so it first appears at its final position.
                    DialogPlacement.Place(prefDialog, false);

                    prefDialog.Show();
                    prefDialog.BringToFront();
                    prefDialog.Focus();

                    // Opacity is raised last, so the dialog is not seen before it is placed and
                    // shown.
                    m_prefDiag.Opacity = 1;
                }
                else
                {
                    prefDialog.Show();
                    prefDialog.Focus();
                }
            }

            return true;
        }

        /// <summary>
        /// Refreshes this instance.
        /// </summary>
        public override void Refresh()
        {
            base.Refresh();

            PreferencesDialog prefDialog = (PreferencesDialog)this.GetAddableObject();

            if (this.Children.Count > 0)
            {
                // An out-of-range index falls back to the first child. For example, SelectedIndex
                // -1 with 3 children shows child 0.
                int index = this.SelectedIndex;
                if (this.SelectedIndex < 0 || this.SelectedIndex >= this.Children.Count)
                {
                    index = 0;
                }

                // Each child's addable object must be a Control to become the main panel.
                prefDialog.ResetMainPanel((Control)this.Children[index].GetAddableObject());
            }
        }

        /// <summary>
        /// Sets the visuals.
        /// </summary>
        public override void InitializeControls()
        {
            base.InitializeControls();

            PreferencesDialog prefDialog = (PreferencesDialog)this.GetAddableObject();

            // The order of these paths must match Children, because
            // prefs_OnSelectedPreferenceGroup uses a path's position as the child index.
            m_preferencePaths = ((PreferenceDialogViewSpec)this.ViewSpec).GetPreferencePaths();

            prefDialog.InitializeTree(((PreferenceDialogViewSpec)this.ViewSpec).GetPreferenceGroupsAndPaths());
        }

        /// <summary>
        /// Resets this instance.
        /// </summary>
        public override void Reset()
        {
            base.Reset();

            Form form = (Form)this.GetAddableObject();

            // Reapplied on every Reset, so the size grip stays hidden.
            form.SizeGripStyle = SizeGripStyle.Hide;
        }

        /// <summary>
        /// Does the layout.
        /// </summary>
        public override void DoLayout()
        {
            // Resumes the layout suspended in constructControls before the base lays out the
            // children.
            ControlUtilities.MonitoredResumeLayout(m_prefDiag, m_suspendId);

            base.DoLayout();
        }

        /// <summary>
        /// Posts the layout.
        /// </summary>
        public override void PostLayout()
        {
            base.PostLayout();

            // The page is laid out after the base post-layout has finished.
            m_prefDiag.LayoutPage();
        }

        /// <summary>
        /// Prefses the on apply preferences.
        /// </summary>
        void prefs_OnApplyPreferences()
        {
            ViewSpec.ApplyValues(ViewSpec.CurrentContext, false);
        }

        /// <summary>
        /// Prefses the on selected preference group.
        /// </summary>
        /// <param name="path">The path.</param>
        void prefs_OnSelectedPreferenceGroup(string path)
        {
            PreferencesDialog prefDialog = (PreferencesDialog)this.GetAddableObject();

            // With duplicate paths the last one wins. An unknown path gives -1, which Refresh maps
            // to the first child.
            int index = m_preferencePaths.LastIndexOf(path);

            // Proxy index, spec index and selected flags are all set before FireSelected, so
            // listeners see consistent state.
            this.SelectedIndex = index;

            ViewSpec.SelectedIndex = this.SelectedIndex;

            ViewSpec.Selected = true;

            this.Selected = true;

            this.ViewSpec.FireSelected(true);
        }

        /// <summary>
        /// Prefses the form closed.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="FormClosedEventArgs"/> instance containing the event data.</param>
        void prefs_FormClosed(object sender, FormClosedEventArgs e)
        {
            ((PreferenceDialogViewSpec)this.ViewSpec).IsOpened = false;
        }
    }
}
