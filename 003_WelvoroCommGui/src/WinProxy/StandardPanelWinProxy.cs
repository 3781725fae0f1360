/*
 * Hosts a StandardFormPanel, a panel with buttons, an aux checkbox and a message icon, for a
 * StandardFormPanelViewSpec. When no container exists yet, constructControls creates the panel,
 * suspends its layout, and uses its main panel as both container and control. AttachEvents and
 * DetachEvents subscribe and unsubscribe the button and checkbox handlers once, guarded by
 * m_isStandPanelAttached. A button press fires the button event, hides the panel, then fires the
 * closing results. Reset maps the spec onto the panel, and DoLayout makes it visible and resumes
 * its layout.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.WinProxy
{
    // This element can participate in queue driven structure.
    public class StandardPanelWinProxy : PanelWinProxy
    {
        /// <summary>
        /// Stays null when a container already existed before constructControls; Reset and DoLayout
        /// skip their panel steps in that case.
        /// </summary>
        protected StandardFormPanel m_standardPanel;
        /// <summary>
        /// Set only by AttachEvents and cleared only by DetachEvents, so each handler is subscribed
        /// at most once; m_isActive follows the same value.
        /// </summary>
        private Boolean m_isStandPanelAttached = false;
        private string m_lastButtonPressed = "";

        /// <summary>
        /// Read-only view of the attach flag, listed under the DEBUG category in property grids.
        /// </summary>
        [Category("DEBUG")]
        [Description("Debugging information.")]
        public Boolean IsStandardPanelAttached
        {
            get
            {
                return m_isStandPanelAttached;
            }
        }

        /// <summary>
        /// Capability flags: unlike the form proxy, this one reports no label and no selected
        /// state, and, as there, no expanded state.
        /// </summary>
        public override Boolean CanHaveLabel
        {
            get { return false; }
        }        
        public override Boolean HasVisible
        {
            get { return true; }
        }
        public override Boolean HasEnabled
        {
            get { return true; }
        }
        public override Boolean HasExpanded
        {
        	get { return false; }
        }
        public override Boolean HasChecked
        {
            get { return true; }
        }
        public override Boolean HasSelected
        {
            get { return false; }
        }
        public override Boolean HasTextFont
        {
            get { return true; }
        }
        public override Boolean HasTextColor
        {
            get { return true; }
        }

        /// <summary>
        /// Reports that layout updates for this proxy cannot be suspended.
        /// </summary>
        public override Boolean CanSuspendLayoutUpdates
        {
            get { return false; }
        }

        protected override void constructControls()
        {
            // Only when no container exists yet. Otherwise m_standardPanel stays null and the base
            // class builds the controls on its own.
            if (m_container == null)
            {
                this.m_standardPanel = new global::Welvoro.Comm.Gui.UserControls.StandardFormPanel();
                // Layout stays suspended until DoLayout resumes it with this same token.
                this.m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_standardPanel);
                m_basePanel = m_standardPanel.MainPanel;
                this.m_container = m_basePanel;
                if (m_control == null) m_control = m_basePanel;
            }
            base.constructControls();
        }

        protected override void initializeControls()
        {
            StandardFormPanelViewSpec spec = (StandardFormPanelViewSpec)ViewSpec;

            // The main panel fills the standard panel, while the standard panel grows and shrinks
            // to fit its content.
            if (m_basePanel != null)
            {
                m_basePanel.Dock = DockStyle.Fill;
            }

            if (m_standardPanel != null)
            {
                m_standardPanel.AutoSize = true;
                m_standardPanel.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            }
        }

        public override void AttachEvents(ControlProxyMethods attacher)
        {
            base.AttachEvents(attacher);

            // Runs only when CanAttach allows it and the handlers are not yet attached, so a
            // repeated call adds no duplicate subscription.
            if (CanAttach() && m_isStandPanelAttached == false)
            {
                m_isStandPanelAttached = true;
                m_isActive = true;

                m_standardPanel.OnButtonPressed += cbox_OnButtonPressed;
                m_standardPanel.OnAuxCheckboxChanged += cbox_OnAuxCheckboxChanged;
            }
        }

        public override void DetachEvents(ControlProxyMethods detacher)
        {
            base.DetachEvents(detacher);

            // Mirrors AttachEvents: the handlers are removed only when attached and CanDetach
            // allows it, and the proxy becomes inactive.
            if (CanDetach() && m_isStandPanelAttached == true)
            {
                m_isStandPanelAttached = false;
                m_isActive = false;

                m_standardPanel.OnButtonPressed -= cbox_OnButtonPressed;
                m_standardPanel.OnAuxCheckboxChanged -= cbox_OnAuxCheckboxChanged;
            }
        }

        protected virtual void cbox_OnAuxCheckboxChanged()
        {
            StandardFormPanelViewSpec spec = (StandardFormPanelViewSpec)ViewSpec;
            // Passes the panel's current checkbox state to the spec with fireEvent set.
            spec.FireStandardPanelAuxCheckboxChanged(m_standardPanel.IsAuxCheckboxChecked, true);
        }

        protected virtual void cbox_OnButtonPressed(string button)
        {
            m_lastButtonPressed = button;
            StandardFormPanelViewSpec spec = (StandardFormPanelViewSpec)ViewSpec;

            // Order matters: the button event fires first, then the panel hides, so closing-result
            // handlers already find it hidden. Every press closes the panel.
            spec.FireStandardPanelButtonPressed(button, true);

            // hide panel on closing results
            m_standardPanel.Hide();

            // fire closing results event
            spec.FireStandardPanelClosingResults(button, true);
        }

        protected override void setAutoSize(object control, Boolean auto)
        {
            // Ignores the control argument and always applies the setting to the main panel.
            m_basePanel.AutoSize = auto;
        }

        // this function actually only binds data received from spec to the data input of the actual element.
        public override void Add(IControlProxy child)
        {
            // Refuse sub-elements from this point forward.
            child.ViewSpec.IsInitialized = false;
            // The child stays marked uninitialized while the base and container adds run; it is
            // set back to true afterwards, whatever its earlier value.
            base.Add(child);
            if (m_container != null)
            {
                // Only non-Form WinForms controls are placed in the container panel. A Form is
                // top-level and cannot be added to a Controls collection.
                if (child.RawControl is System.Windows.Forms.Control && !(child.RawControl is System.Windows.Forms.Form))
                {
                    Panel p = (Panel)m_container;
                    p.Controls.Add((System.Windows.Forms.Control)child.RawControl);
                }
                // A single drop-enabled child turns on AllowDrop for the whole container; nothing
                // here turns it off again.
                if (child.ViewSpec.DropEnabled)
                {
                    Panel p = (Panel)m_container;
                    p.AllowDrop = true;
                }
            }
            child.ViewSpec.IsInitialized = true;
        }

        public override void AddedToParent(IControlProxy parent)
        {
            base.AddedToParent(parent);
            Control ctr_parent = ((Control)m_container).Parent;
        }

        public override void Reset()
        {
            base.Reset();

            // Without a standard panel, only the base reset applies.
            if (m_standardPanel == null) return;

            StandardFormPanel pnl = m_standardPanel;
            StandardFormPanelViewSpec spec = (StandardFormPanelViewSpec)ViewSpec;

            string msgIconImageName = string.Empty;

            #region Mode / Type
            // Picks the icon resource name from FormType; Manual and unlisted types leave the name
            // empty, which clears the image below.
            if (spec.FormType != StandardFormType.Manual)
            {
                switch (spec.FormType)
                {
                    case StandardFormType.Alert:
                        msgIconImageName = "alertDialogIcon.png";
                        break;

                    case StandardFormType.Input:
                        msgIconImageName = "inputDialogIcon.png";
                        break;

                    case StandardFormType.Question:
                        msgIconImageName = "questionDialogIcon.png";
                        break;

                    case StandardFormType.Error:
                        msgIconImageName = "errorDialogIcon.png";
                        break;

                    default:
                        break;
                }
            }

            // Same button-type mapping as the form proxy, but here the labels go in natural order.
            if (spec.FormButtonType == StandardFormButtonType.NoButton)
                pnl.FormType = StandardFormTypes.None;
            else if (spec.FormButtonType == StandardFormButtonType.OKOnly)
                pnl.FormType = StandardFormTypes.OKOnly;
            else if (spec.FormButtonType == StandardFormButtonType.CancelOk)
                pnl.FormType = StandardFormTypes.OkCancel;
            else if (spec.FormButtonType == StandardFormButtonType.CloseOnly)
                pnl.FormType = StandardFormTypes.CloseOnly;
            else if (spec.FormButtonType == StandardFormButtonType.CancelOnly)
                pnl.FormType = StandardFormTypes.CancelOnly;
            else if (spec.FormButtonType == StandardFormButtonType.DoneOnly)
                pnl.FormType = StandardFormTypes.DoneOnly;
            else if (spec.FormButtonType == StandardFormButtonType.YesNo)
                pnl.FormType = StandardFormTypes.YesNo;
            else if (spec.FormButtonType == StandardFormButtonType.CancelButton2Button3)
            {
                pnl.FormType = StandardFormTypes.Button1Button2Cancel;
                // "A,B" sets Button2 to "A" and Button3 to "B". "A,B,C" fills Button1, Button2 and
                // Button3 in that order. Other counts leave the texts unchanged.
                List<string> buttons = StringUtilities.SplitByComma(((StandardFormPanelViewSpec)ViewSpec).ButtonLabels);
                if (buttons.Count == 2)
                {
                    pnl.Button2.Text = buttons[0];
                    pnl.Button3.Text = buttons[1];
                }
                else if (buttons.Count == 3)
                {
                    pnl.Button1.Text = buttons[0];
                    pnl.Button2.Text = buttons[1];
                    pnl.Button3.Text = buttons[2];
                }
            }
            else if (spec.FormButtonType == StandardFormButtonType.Button1Button2Button3)
            {
                pnl.FormType = StandardFormTypes.Button1Button2Button3;
                List<string> buttons = StringUtilities.SplitByComma(((StandardFormPanelViewSpec)ViewSpec).ButtonLabels);
                // Labels are applied only when there are exactly three.
                if (buttons.Count == 3)
                {
                    pnl.Button1.Text = buttons[0];
                    pnl.Button2.Text = buttons[1];
                    pnl.Button3.Text = buttons[2];
                }
            }
            #endregion

            #region Size
            Size sz = new Size();
            // Sizes come from the same StandardFormViewSpec.WindowSizes table as for the form.
            // Unlike the form proxy, a manual size does not place button labels again.
            if (spec.FormSizeType != StandardFormSizeType.Manual)
            {
                CBPair<int, int> pair = StandardFormViewSpec.WindowSizes[spec.FormSizeType];
                sz.Width = pair.First;
                sz.Height = pair.Second;
            }
            else
            {
                sz.Width = spec.Width;
                sz.Height = spec.Height;
            }

            this.Width = sz.Width;
            this.Height = sz.Height;
            #endregion

            #region Image
            // The icon is loaded by name from the application's resources; an empty name clears
            // any earlier image.
            if (!string.IsNullOrEmpty(msgIconImageName))
            {
                System.Drawing.Image image = ViewSpec.CurrentContext.CurrentApplication.GetResourceAsImage(msgIconImageName);
                pnl.SetImage(image);
            }
            else
                pnl.SetImage(null);
            #endregion

            #region Checkbox
            // The checkbox is set only when both key and label are non-empty; otherwise it is left
            // as it was.
            if (!string.IsNullOrEmpty(spec.AuxCheckboxKey) && !string.IsNullOrEmpty(spec.AuxCheckBoxLabel))
            {
                pnl.AuxCheckboxLabel = spec.AuxCheckBoxLabel;
                pnl.IsAuxCheckboxChecked = spec.AuxCheckboxIsChecked;
            } 
            #endregion
        }

        /// <summary>
        /// Order: base layout, make both panels visible, resume the suspended layout, force a
        /// layout pass on the main panel, then tell the standard panel layout is complete.
        /// </summary>
        public override void DoLayout()
        {
            base.DoLayout();
            if (m_basePanel != null)
                m_basePanel.Visible = true;

            if (m_standardPanel != null)
            {
                m_standardPanel.Visible = true;
                ControlUtilities.MonitoredResumeLayout(m_standardPanel, m_suspendId);
            }

            if (m_basePanel != null)
                m_basePanel.PerformLayout();

            if (m_standardPanel != null)
                m_standardPanel.LayoutCompleted();
        }
    }
} 
