/*
 * Wraps an editor view spec in a WinForms control that holds the spec's tabs plus a button area,
 * shown either as a panel embedded in its parent or as a separate owned dialog. The choice is read
 * from the spec's IsEmbedded flag in constructControls and decides what m_control is: the
 * EditorPanel itself, or an EditorDialog that contains one. The panel's buttons and checkboxes are
 * forwarded to the spec through IEditorViewSpec Fire* calls once AttachEvents has run. Layout is
 * suspended at construction and resumed in DoLayout with the saved id. For a dialog,
 * ActivateElement fits it to its content before making it visible. A name typed into the panel is
 * sanitized and sent as a reserve request, and the accepted name returned through
 * AcceptedNameRequest becomes the title on later refreshes.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;

using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;

using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;

using Welvoro.Comm.Gui.UserControls;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class EditorContainerWinProxy : TabsWinProxy, IEditorProxy
    {
        /// <summary>
        /// The panel's button area; Add casts it to Panel, so it must be a Panel whenever buttons
        /// are added.
        /// </summary>
        protected Control       m_buttonArea = null;
        /// <summary>
        /// Last name accepted through AcceptedNameRequest; when non-empty, Refresh uses it as the
        /// title instead of the spec's label.
        /// </summary>
        protected string        m_lastSecured = null;
        private EditorDialog    m_editorDialog = null;
        private bool            m_isEmbedded = false;
        private EditorPanel     m_editorPanel = null;

        /// <summary>
        /// Guards AttachEvents and DetachEvents so the panel's editor events are subscribed at most
        /// once, whatever the number of attach calls.
        /// </summary>
        private bool            m_isEditContAttached = false;

        [System.ComponentModel.Category("DEBUG")]
        [System.ComponentModel.Description("Debugging information.")]
        public bool IsEditorContainerAttached => m_isEditContAttached;
        
        public override bool CanHaveLabel => false;

        // IVisibleControlProxy
        // IEnableControlProxy
        public override bool HasVisible => true;
        public override bool HasEnabled => true;

        // IToggleControlProxy
        public override bool HasExpanded => false;
        public override bool HasChecked => false;

        // IListControlProxy
        public override bool HasSelected => false;

        // ITextControlProxy
        public override bool HasTextFont => true;
        public override bool HasTextColor => true;

        // A dialog is placed when first shown (EditorDialog.FitToContent), so a reset leaves it
        // where it is; only an embedded panel takes the spec's position.
        public override bool HasLocation => m_isEmbedded;

        // IDefaultOptionControlProxy
        public bool IsDefault
        {
            get
            {
                return m_editorPanel.GetDefaultCheckBox().Checked;
            }
            set
            {
                // The handler is removed while Checked is set so that a programmatic change is not
                // reported back to the spec as a user change through FireEditorDefault; it is then
                // added again.
                m_editorPanel.OnEditorUseAsDefaultChange -= editor_OnEditorUseAsDefaultChange;
                m_editorPanel.GetDefaultCheckBox().Checked = value;
                m_editorPanel.OnEditorUseAsDefaultChange += editor_OnEditorUseAsDefaultChange;
            }
        }
        
        // IDefaultOptionControlProxy
        public bool IsSynchronize
        {
            get
            {
                return m_editorPanel.GetSyncCheckBox().Checked;
            }
            set
            {
                // Same pattern as IsDefault: the synchronize handler is taken off for the
                // assignment so that setting the value from code fires no FireEditorSynchronize.
                m_editorPanel.OnEditorSynchronizeChange -= editor_OnEditorSynchronizeChange;
                m_editorPanel.GetSyncCheckBox().Checked = value;
                m_editorPanel.OnEditorSynchronizeChange += editor_OnEditorSynchronizeChange;
            }
        }

        // IDefaultOptionControlProxy
        public bool IsDefaultAvailable
        {
            get
            {
                return m_editorPanel.GetDefaultCheckBox().Visible;
            }
            set
            {
                // Shows or hides the default checkbox; IsDefault still reads its Checked state
                // when it is hidden.
                m_editorPanel.GetDefaultCheckBox().Visible = value;
            }
        }
        
        public bool IsEmbedded
        {
            get
            {
                return m_isEmbedded;
            }
            set
            {
                m_isEmbedded = value;
            }
        }
        // .ctor

        protected override void constructControls()
        {
            EditorViewSpec vs = (EditorViewSpec)ViewSpec;
            // Must be read before the branch below, which builds either an embedded panel or a
            // dialog from it.
            m_isEmbedded = vs.IsEmbedded;

            ICommContext icc = ViewSpec.CurrentContext;
            IApplicationComm app = icc.CurrentMainApplication;
            bool isBeta = app.IsRunningInBetaMode(icc);

            // The base builds m_container and m_tabs; the editor controls are only created when
            // that container is a TabControl, and otherwise m_editorPanel stays null.
            base.constructControls();
            if (m_container is TabControl)
            {
                if (m_isEmbedded)
                {
                    m_editorPanel = new EditorPanel();
                    // The suspend id is kept in m_suspendId and handed back in DoLayout to resume
                    // this same layout suspension.
                    m_suspendId = m_editorPanel.MonitoredSuspendLayout();
                    m_control = m_editorPanel;
                    m_editorPanel.GetExportButton().Visible = true;
                }
                else
                {
                    m_editorDialog = new EditorDialog();
                    // The dialog is owned by the main application's form, taken from the raw
                    // control of the application spec's proxy.
                    m_editorDialog.Owner = (Form)((IViewSpec)(object)ViewSpec.CurrentContext.CurrentMainApplication.AppSpec).ControlProxy.RawControl;

                    // Starts fully transparent so the dialog cannot be seen before ActivateElement
                    // has laid it out and fitted it; Hide also returns it to this state.
                    m_editorDialog.Opacity = 0.0;
                    // Initial placement is offset 30 pixels right and down from the owner, e.g. an
                    // owner at (100, 200) puts the dialog at (130, 230).
                    m_editorDialog.Location = new Point(m_editorDialog.Owner.Location.X + 30, m_editorDialog.Owner.Location.Y + 30);
                    
                    m_suspendId = m_editorDialog.MonitoredSuspendLayout();
                    m_editorPanel = m_editorDialog.GetEditorPanel();
                    m_control = m_editorDialog;
                    // Export starts visible in both modes; initializeControls removes it again
                    // when the spec does not allow export.
                    m_editorPanel.GetExportButton().Visible = true;
                }
                m_editorPanel.SetTabArea(m_tabs);
                m_buttonArea = m_editorPanel.GetButtonArea();
            }
        }

        protected override void initializeControls()
        {
            if (m_editorPanel != null)
            {
                EditorViewSpec vs = (EditorViewSpec)(ViewSpec);
                m_editorPanel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
                m_editorPanel.Dock = DockStyle.Fill;

                m_editorPanel.SetName(ViewSpec.Label);

                // Each button or display the spec does not permit is removed from the panel, and
                // ResetSpacing then re-spaces what is left.
                if (!vs.CanApply)
                {
                    m_editorPanel.RemoveApplyButton();
                }
                if (!vs.CanEditorAddToLibrary)
                {
                    m_editorPanel.RemoveRemoveButton();
                }
                if (!vs.CanReset)
                {
                    m_editorPanel.RemoveResetButton();
                }
                if (!vs.CanExport)
                {
                    m_editorPanel.RemoveExportButton();
                }
                if (!vs.ShowName)
                {
                    m_editorPanel.RemoveNameDisplay();
                }

                m_editorPanel.ResetSpacing();
            }

            // The name-change handler is subscribed here rather than in AttachEvents, so it is
            // active whenever the panel is initialized; DestroyElement is where it is removed.
            m_editorPanel.OnEditorNameChange += editor_OnEditorNameChange;
        }

        public virtual void ForceCancel()
        {
            // An embedded panel is only hidden, while a dialog is closed.
            if (m_isEmbedded)
            {
                m_editorPanel.Hide();
            }
            else
            {
                m_editorDialog.Close();
            }
        }

        public virtual void Hide()
        {
            // The dialog is made transparent rather than hidden, so it stays open and can be shown
            // again by setting Opacity back to 1.
            if (!m_isEmbedded && m_editorDialog != null)
            {
                m_editorDialog.Opacity = 0.0f;
            }
        }

        // IGuiProxyBase
        
        public override void DestroyElement()
        {
            m_editorPanel.OnEditorNameChange -= editor_OnEditorNameChange;
            base.DestroyElement();
        }

        public override void AttachEvents(ControlProxyMethods attacher)
        {
            base.AttachEvents(attacher);
            if (CanAttach() && m_editorPanel != null && !m_isEditContAttached)
            {
                // Setting the flag first means a second AttachEvents call finds it true and adds
                // no second set of handlers.
                m_isEditContAttached = true;
                m_isActive = true;

                m_editorPanel.OnEditorApply += editor_OnEditorApply;
                m_editorPanel.OnEditorCancel += editor_OnEditorCancel;
                m_editorPanel.OnEditorOK += editor_OnEditorOK;
                m_editorPanel.OnEditorOKButton += editor_OnEditorOKButton;
                m_editorPanel.OnEditorRemove += editor_OnEditorRemove;
                m_editorPanel.OnEditorExport += editor_OnEditorExport;

                m_editorPanel.OnEditorSynchronizeChange += editor_OnEditorSynchronizeChange;
                m_editorPanel.OnEditorUseAsDefaultChange += editor_OnEditorUseAsDefaultChange;
                m_editorPanel.OnEditorReset += editor_OnEditorReset;
            }
        }

        public override void DetachEvents(ControlProxyMethods detacher)
        {
            base.DetachEvents(detacher);
            if (CanDetach() && m_editorPanel != null && m_isEditContAttached)
            {
                // Cleared before the handlers are removed, so a later AttachEvents subscribes them
                // afresh.
                m_isEditContAttached = false;
                m_isActive = false;

                m_editorPanel.OnEditorApply -= editor_OnEditorApply;
                m_editorPanel.OnEditorCancel -= editor_OnEditorCancel;
                m_editorPanel.OnEditorOK -= editor_OnEditorOK;
                m_editorPanel.OnEditorOKButton -= editor_OnEditorOKButton;
                m_editorPanel.OnEditorRemove -= editor_OnEditorRemove;
                m_editorPanel.OnEditorExport -= editor_OnEditorExport;

                m_editorPanel.OnEditorSynchronizeChange -= editor_OnEditorSynchronizeChange;
                m_editorPanel.OnEditorUseAsDefaultChange -= editor_OnEditorUseAsDefaultChange;
                m_editorPanel.OnEditorReset -= editor_OnEditorReset;
            }
        }

        public virtual EditorPanel GetEditorPanel()
        {
            return m_editorPanel;
        }

        // Events:

        protected virtual void editor_OnEditorReset()
        {
            IEditorViewSpec vs = (IEditorViewSpec)ViewSpec;
            vs.FireEditorReset(true);
        }

        protected virtual void editor_OnEditorUseAsDefaultChange()
        {
            IEditorViewSpec vs = (IEditorViewSpec)ViewSpec;
            vs.FireEditorDefault(true);
        }

        protected virtual void editor_OnEditorSynchronizeChange()
        {
            IEditorViewSpec vs = (IEditorViewSpec)ViewSpec;
            vs.FireEditorSynchronize(true);
        }

        protected virtual void editor_OnEditorNameChange()
        {
            // The typed name is sanitized and written back into the edit box, and the text is then
            // read back from the box so the request carries exactly what the box shows.
            String controlName = paraAllignedName(m_editorPanel.GetNameEdit().Text);
            m_editorPanel.GetNameEdit().Text = controlName;
            String text = m_editorPanel.GetNameEdit().Text;

            IEditorViewSpec vs = (IEditorViewSpec)ViewSpec;

            // Reserves the name through the spec; the answer comes back through
            // AcceptedNameRequest.
            vs.FireEditorNameReserveRequest(text, true);
        }

        /// <summary>
        /// Replaces every listed character with an underscore, e.g. "my name.v2" becomes
        /// "my_name.v2" after the space pass and then "my_name_v2" after the dot pass. Characters
        /// not in the list, such as letters, digits and "_", pass through unchanged. name must not
        /// be null, because Contains is called on it.
        /// </summary>
        private string paraAllignedName(string name)
        {
            string[] aditionaInvalidEntry = new string[]
            {
                " ",
                "`",
                ",",
                ".",
                "{", "}",
                "/",
                "!",
                "\\",
                "<", ">",
                "@",
                "#",
                "$",
                "%",
                "^",
                "&",
                "*",
                "'",
                "\"",
                ";",
                "(", ")",
                ":",
                "|",
                "[", "]",
                "?",
                "+",
                "=",
                "-",
            };

            for (int i = 0; i < aditionaInvalidEntry.Length; i++)
            {
                if (name.Contains(aditionaInvalidEntry[i]))
                {
                    name = name.Replace(aditionaInvalidEntry[i], "_");
                }
            }

            return name;
        }

        protected virtual void editor_OnEditorRemove()
        {
            EditorPanel editPanel = GetEditorPanel();
            // The panel's location is converted to screen coordinates so the spec receives a point
            // in screen space with the remove request.
            Point point = editPanel.PointToScreen(editPanel.Location);

            IEditorViewSpec vs = (IEditorViewSpec)ViewSpec;

            vs.FireEditorRemove(point, true);
        }

        protected virtual void editor_OnEditorExport()
        {
            IEditorViewSpec vs = (IEditorViewSpec)ViewSpec;
            vs.FireEditorExport(true);
        }

        protected virtual void editor_OnEditorOKButton()
        {
            IEditorViewSpec vs = (IEditorViewSpec)ViewSpec;
            vs.FireEditorOKButton(true);
        }

        protected virtual void editor_OnEditorOK()
        {
            IEditorViewSpec vs = (IEditorViewSpec)ViewSpec;
            vs.FireEditorOK(true);
        }

        protected virtual void editor_OnEditorCancel()
        {
            IEditorViewSpec vs = (IEditorViewSpec)ViewSpec;
            vs.FireEditorCancel(true);
        }

        protected virtual void editor_OnEditorApply()
        {
            IEditorViewSpec vs = (IEditorViewSpec)ViewSpec;
            vs.FireEditorApply(true);
        }

        // IProxyParent

        public override void Add(IControlProxy child)
        {
            // Button children are placed in the editor's button area instead of the tab container;
            // any other child goes to the base.
            if (child.ViewSpec is ButtonViewSpec)
            {
                if (m_buttonArea != null)
                {
                    Panel buttonArea = (Panel)m_buttonArea;
                    // If there is no button area, or the button's raw control is not a ButtonBase,
                    // the child is not added anywhere.
                    if (child.RawControl != null && child.RawControl is ButtonBase)
                    {
                        ButtonBase butt = (ButtonBase)child.RawControl;
                        // The new button is put in front of the existing ones: an area holding [A,
                        // B] is rebuilt as [C, A, B] when C is added, by copying into a larger
                        // array, clearing and re-adding.
                        Control[] newButtonArea = new Control[buttonArea.Controls.Count + 1];

                        newButtonArea[0] = butt;
                        buttonArea.Controls.CopyTo(newButtonArea, 1);

                        buttonArea.Controls.Clear();
                        buttonArea.Controls.AddRange(newButtonArea);
                        // Reset is called after the button is in place in the area.
                        child.Reset();
                    }
                }
            }
            else
            {
                base.Add(child);
            }
        }

        // IDialogControlProxy

        public override bool ActivateElement()
        {
            // Embedded editors need no activation and are reported as activated; only the dialog
            // path below shows or hides anything.
            if (!IsEmbedded)
            {
                EditorDialog dialog = (EditorDialog)m_control;
                ViewSpecs.EditorViewSpec editSpec = (ViewSpecs.EditorViewSpec)(ViewSpec);

                if (dialog != null && editSpec != null)
                {
                    if (editSpec.Visible)
                    {
                        dialog.InitForm(true);
                        dialog.LayoutCompleted(false);
                        if (editSpec.ActivateModal)
                        {
                            // The dialog is made visible briefly so layout and FitToContent can
                            // measure it, then hidden again before ShowDialog, which cannot be
                            // called on a form that is already visible. ShowDialog blocks until
                            // the dialog closes.
                            dialog.Visible = true;
                            dialog.BringToFront();
                            ViewSpec.PerformLayout(ViewSpec.CurrentContext, true);
                            dialog.FitToContent();
                            dialog.Visible = false;
                            dialog.Opacity = 1.0;
                            dialog.ShowDialog();
                        }
                        else
                        {
                            // A modeless dialog is shown while still transparent, laid out and
                            // fitted, and only then made opaque, so the user sees only the fitted
                            // form.
                            dialog.Show();
                            dialog.BringToFront();
                            ViewSpec.PerformLayout(ViewSpec.CurrentContext, true);
                            dialog.FitToContent();
                            dialog.Opacity = 1.0;
                            dialog.ShowInTaskbar = true;
                        }
                    }
                    else
                    {
                        dialog.Hide();
                    }
                }
            }

            return true;
        }

        public override void Refresh()
        {
            base.Refresh();
            EditorPanel editPanel = GetEditorPanel();

            base.Refresh();

            // The title is the last accepted name if one exists, otherwise the spec's label; the
            // name display below always takes the label.
            if (!String.IsNullOrEmpty(m_lastSecured))
            {
                if (!IsEmbedded && m_editorDialog != null)
                {
                    m_editorDialog.Text = m_lastSecured;
                }
                editPanel.Text = m_lastSecured;
            }
            else
            {
                if (!IsEmbedded && m_editorDialog != null)
                {
                    m_editorDialog.Text = ViewSpec.Label;
                }
                editPanel.Text = ViewSpec.Label;
            }
            editPanel.SetName(ViewSpec.Label);
            editPanel.GetButtonArea();

            // Set the Icon
            List<ICommBase> items = ViewSpec.GetData(ViewSpec.CurrentContext);

            // Icons apply only to a dialog; an embedded panel stops here.
            if (IsEmbedded || m_editorDialog == null)
            {
                return;
            }

            // The icon is picked from the first source that is set: the spec's small icon, the
            // small icon of the first data item if that item is an IGuidComm, the spec's
            // ResourceId, and finally the application's title icon. If none is set, the dialog
            // keeps its current icon.
            if (!String.IsNullOrEmpty(ViewSpec.SmallIconResource))
            {
                m_editorDialog.Icon = new System.Drawing.Icon(ViewSpec.CurrentContext.CurrentApplication.GetResource(ViewSpec.SmallIconResource));
            }
            else if (items.Count > 0 && items[0] is IGuidComm && !String.IsNullOrEmpty(((IGuidComm)items[0]).SmallIconResource))
            {
                System.Drawing.Image image = ViewSpec.CurrentContext.CurrentApplication.GetResourceAsImage(((IGuidComm)items[0]).SmallIconResource);
                // The first data item's image is converted to a 16-pixel icon.
                m_editorDialog.Icon = ImageUtilities.MakeIcon(image, 16, true);
            }
            else if (!String.IsNullOrEmpty(ViewSpec.ResourceId))
            {
                m_editorDialog.Icon = new System.Drawing.Icon(ViewSpec.CurrentContext.CurrentApplication.GetResource(ViewSpec.ResourceId));
            }
            else
            {
                string resourceId = ((ApplicationViewSpec)ViewSpec.CurrentContext.CurrentApplication.AppSpec).TitleIconResourceId;
                if (!String.IsNullOrEmpty(resourceId))
                {
                    m_editorDialog.Icon = new System.Drawing.Icon(ViewSpec.CurrentContext.CurrentApplication.GetResource(resourceId));
                }
            }
        }

        public override void DoLayout()
        {
            EditorPanel editPanel = GetEditorPanel();

            // The dialog path resumes the panel's layout and then the dialog's with the id saved
            // in constructControls, where the suspend was taken on the dialog; the embedded path
            // resumes the panel with that id, since there the suspend was taken on the panel.
            if (!IsEmbedded && m_editorDialog != null)
            {
                m_editorDialog.Update();
                editPanel.Update();

                m_editorPanel.MonitoredResumeLayout(true);
                m_editorDialog.MonitoredResumeLayout(m_suspendId);
                m_editorDialog.Refresh();
            }
            else
            {
                m_editorPanel.MonitoredResumeLayout(m_suspendId);
            }
            base.DoLayout();
        }

        
        // IEditorProxy
        public void AcceptedNameRequest(bool accepted, string name)
        {
            // The panel is told whether the name was accepted, and the name is stored for Refresh
            // to use as the title; it is stored whatever the value of accepted.
            m_editorPanel.AcceptedNameChange(accepted);
            m_lastSecured = name;
        }
    }
}
