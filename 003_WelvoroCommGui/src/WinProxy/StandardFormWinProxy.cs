/*
 * Presents a StandardFormViewSpec as a StandardForm window. constructForm creates the form,
 * suspends its layout, and makes it the main form. Unless they are already set, it also makes the
 * form the control and its main panel the container. initializeControls keeps the form hidden and
 * subscribes to its button and aux-checkbox events; those handlers pass each change on to the spec
 * with fireEvent set. Reset copies the spec onto the form: button set and labels, size, start
 * position, border style, checkbox, title and message framing. showForm then lays out and shows
 * the form, either running it modally and reporting the closing result, or showing it modelessly
 * through the base class.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.WinProxy
{
    // This element can participate in queue driven structure. 
    public class StandardFormWinProxy : FormWinProxy
    {
        /// <summary>
        /// The form built by constructForm; it is always assigned to m_mainForm, and to m_control
        /// only when nothing set m_control first.
        /// </summary>
        protected global::Welvoro.Comm.Gui.Forms.StandardForm m_standForm;
        /// <summary>
        /// Token returned by MonitoredSuspendLayout when constructForm suspends the new form's
        /// layout.
        /// </summary>
        private int m_suspendId2;
        /// <summary>
        /// Name of the last button the form reported. It is cleared in initializeControls and set
        /// by cbox_OnButtonPressed. After ShowModal returns, a non-empty value is reported as the
        /// closing result in place of the DialogResult name.
        /// </summary>
        private string m_lastButtonPressed = "";
            
        /// <summary>
        /// Capability flags: this proxy reports support for a label, visibility, enabled, checked
        /// and selected state, text font and text color, but not for expanded state.
        /// </summary>
        public override Boolean CanHaveLabel
        {
            get { return true; }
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
            get { return true; }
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
        /// Runs after the base initialization; the handlers subscribed here carry every form button
        /// press and checkbox change into spec events.
        /// </summary>
        protected override void initializeControls()
        {
            base.initializeControls();

            // Kept hidden here; only showForm makes the form visible, and only when the spec is
            // visible.
            m_standForm.Visible = false;
            // The main panel fills the form and keeps an 8-pixel margin on each side between the
            // form edge and the hosted children.
            m_standForm.MainPanel.Padding = new Padding(8);
            m_standForm.MainPanel.Dock = DockStyle.Fill;
            m_lastButtonPressed = "";
            m_standForm.OnButtonPressed += cbox_OnButtonPressed;
            m_standForm.OnAuxCheckboxChanged += cbox_OnAuxCheckboxChanged;
        }
        
        // gui event to VIE event
        private void cbox_OnAuxCheckboxChanged()
        {
            // Reads the checkbox state from m_control cast to StandardForm, so m_control must be
            // the form, as constructForm arranges when nothing assigned it first.
            StandardFormViewSpec spec = (StandardFormViewSpec)ViewSpec;
            global::Welvoro.Comm.Gui.Forms.StandardForm win_form = (global::Welvoro.Comm.Gui.Forms.StandardForm)m_control;
            spec.FireDialogAuxCheckboxChanged(win_form.IsAuxCheckboxChecked, true);
        }
        
        // gui event to VIE event
        private void cbox_OnButtonPressed(string button)
        {
            // Stored before firing, so that once ShowModal returns, showForm reports this name.
            // For example, a press of "Retry" yields the closing result "Retry"; with no press, a
            // DialogResult.Cancel yields "Cancel".
            m_lastButtonPressed = button;
            StandardFormViewSpec spec = (StandardFormViewSpec)ViewSpec;
            spec.FireDialogButtonPressed(button, true);
            // A modeless dialog is hidden by its button and reports its closing here, as the modal
            // path does after ShowModal, so that its opener closes it out instead of showing it
            // again on the next refresh.
            if (!spec.IsModal) spec.FireDialogClosingResults(button, true);
        }

        /// <summary>
        /// The null checks let an earlier assignment of m_control or m_container stand, while
        /// m_mainForm is always replaced. The layout suspended here is resumed in showForm and
        /// DoLayout.
        /// </summary>
        protected override void constructForm()
        {
            this.m_standForm = new Welvoro.Comm.Gui.Forms.StandardForm();
            this.m_suspendId2 = ControlUtilities.MonitoredSuspendLayout(m_standForm);
            if (m_control == null) m_control = m_standForm;
            m_mainForm = m_standForm;
            if (m_container == null) m_container = m_standForm.MainPanel;
        }

        public override void Add(IControlProxy child)
        {
            base.Add(child);
        }
        
        /// <summary>
        /// Nothing happens for an invisible spec. Otherwise the steps run in order: resume layout,
        /// mark layout complete, size the window, show and paint the form, then run Layout. Only
        /// after that does the method choose the modal or modeless path.
        /// </summary>
        protected override void showForm()
        {
            StandardFormViewSpec spec = (StandardFormViewSpec)ViewSpec;
            global::Welvoro.Comm.Gui.Forms.StandardForm win_form = (global::Welvoro.Comm.Gui.Forms.StandardForm)m_control;
            // For an invisible spec, showForm returns before resuming layout, so the form stays
            // hidden and suspended here.
            if (ViewSpec.Visible == false) return;
            ControlUtilities.MonitoredResumeLayout(win_form);
            win_form.LayoutCompleted(true);
            UpdateWindowSize();
            
            // The form is made visible and painted before Layout, so the layout pass runs on the
            // shown form; the modal branch then hides it again.
            win_form.Visible = true;
            win_form.Update();
            Layout();

            if (spec.IsModal)
            {
                // Hidden again before the modal run. The size reached after layout becomes the
                // minimum, so the user cannot shrink the dialog below its laid-out size.
                win_form.Visible = false;
                win_form.MinimumSize = win_form.Size;

                win_form.BringToFront();

                try
                {
                    // With TakeOwnership, the dialog asks to be topmost for the modal run, and the
                    // finally block always withdraws that request, even when ShowModal or a fired
                    // event throws. Without it, only a prepare event fires, and nothing undoes it
                    // afterwards.
                    if (spec.TakeOwnership == true)
                    {
                        spec.FireDialogWantsTopMost(true, true);
                    }
                    else spec.FireDialogPrepareForModal(true);
                    // The closing results are fired only after ShowModal returns, using the
                    // pressed button's name when one was recorded, else the DialogResult name.
                    DialogResult diag_result = win_form.ShowModal();
                    // first we are going to report the pressed button, Then the cancel/ok of the dialog result.
                    if (!string.IsNullOrEmpty(m_lastButtonPressed)) spec.FireDialogClosingResults(m_lastButtonPressed, true);
                    else spec.FireDialogClosingResults(diag_result.ToString(), true);
                }
                catch (Exception ex)
                {
                    // Any exception from the modal run or the fired events is recorded in the
                    // application's message library instead of being rethrown, so showForm returns
                    // normally.
                    this.ViewSpec.CurrentContext.CurrentApplication.GetMessageLibrary().AddException(ex, this.ViewSpec.CurrentContext);
                }
                finally
                {
                    if (spec.TakeOwnership == true)
                    {
                        spec.FireDialogWantsTopMost(false, true);
                    }
                }
            }
            else
            {
                // Modeless path: the form stays open after this call returns, and its closing is
                // reported from cbox_OnButtonPressed instead.
                win_form.Visible = true;
                win_form.Show();
                base.showForm();
            }
        }

        protected override void activateElement()
        {
            StandardFormViewSpec spec = (StandardFormViewSpec)ViewSpec;
            global::Welvoro.Comm.Gui.Forms.StandardForm win_form = (global::Welvoro.Comm.Gui.Forms.StandardForm)m_control;
            base.activateElement();
        }

        public override void Refresh()
        {
            base.Refresh();
        }

        /// <summary>
        /// After the base reset, the spec is copied onto the form, but only when m_control is a
        /// StandardForm; button labels, size, position and title are set again on every call.
        /// </summary>
        public override void Reset()
        {
            base.Reset();

            if (m_control is global::Welvoro.Comm.Gui.Forms.StandardForm)
            {
                global::Welvoro.Comm.Gui.Forms.StandardForm winForm = (global::Welvoro.Comm.Gui.Forms.StandardForm)m_control;
                StandardFormViewSpec spec = (StandardFormViewSpec)ViewSpec;

                winForm.MinimizeBox = spec.AllowMinimize;

                #region Buttons
                // Maps the spec's button type to the form's FormType. Note that CancelOk becomes
                // OkCancel and NoButton becomes None. Any other type leaves FormType unchanged.
                if (spec.FormButtonType == StandardFormButtonType.OKOnly)
                    winForm.FormType = global::Welvoro.Comm.Gui.Forms.StandardFormTypes.OKOnly;
                else if (spec.FormButtonType == StandardFormButtonType.CancelOk)
                    winForm.FormType = global::Welvoro.Comm.Gui.Forms.StandardFormTypes.OkCancel;
                else if (spec.FormButtonType == StandardFormButtonType.CloseOnly)
                    winForm.FormType = global::Welvoro.Comm.Gui.Forms.StandardFormTypes.CloseOnly;
                else if (spec.FormButtonType == StandardFormButtonType.CancelOnly)
                    winForm.FormType = global::Welvoro.Comm.Gui.Forms.StandardFormTypes.CancelOnly;
                else if (spec.FormButtonType == StandardFormButtonType.DoneOnly)
                    winForm.FormType = global::Welvoro.Comm.Gui.Forms.StandardFormTypes.DoneOnly;
                else if (spec.FormButtonType == StandardFormButtonType.YesNo)
                    winForm.FormType = global::Welvoro.Comm.Gui.Forms.StandardFormTypes.YesNo;
                else if (spec.FormButtonType == StandardFormButtonType.NoButton)
                    winForm.FormType = global::Welvoro.Comm.Gui.Forms.StandardFormTypes.None;
                else if (spec.FormButtonType == StandardFormButtonType.CancelButton2Button3) {
                    winForm.FormType = global::Welvoro.Comm.Gui.Forms.StandardFormTypes.Button1Button2Cancel;
                    // ButtonLabels are split on commas. For example, "Save,Discard" sets Button3
                    // to "Save" and Button2 to "Discard". "A,B,C" sets Button1 to "A", Button3 to
                    // "B" and Button2 to "C". Any other count leaves the button texts as they
                    // were.
                    List<string> buttons = StringUtilities.SplitByComma(((StandardFormViewSpec)ViewSpec).ButtonLabels);
                    if (buttons.Count == 2) {
                        winForm.Button3.Text = buttons[0];
                        winForm.Button2.Text = buttons[1];
                    }
                    else if (buttons.Count == 3) {
                        winForm.Button1.Text = buttons[0];
                        winForm.Button3.Text = buttons[1];
                        winForm.Button2.Text = buttons[2];
                    }
                }
                else if (spec.FormButtonType == StandardFormButtonType.Button1Button2Button3) {
                    winForm.FormType = global::Welvoro.Comm.Gui.Forms.StandardFormTypes.Button1Button2Button3;
                    // Labels are applied only when there are exactly three, in the same Button1,
                    // Button3, Button2 order as above.
                    List<string> buttons = StringUtilities.SplitByComma(((StandardFormViewSpec)ViewSpec).ButtonLabels);
                    if (buttons.Count == 3) {
                        winForm.Button1.Text = buttons[0];
                        winForm.Button3.Text = buttons[1];
                        winForm.Button2.Text = buttons[2];
                    }
                }
                else if (spec.FormButtonType == StandardFormButtonType.Button1Button2) {
                    winForm.FormType = global::Welvoro.Comm.Gui.Forms.StandardFormTypes.Button1Button2;
                    // With exactly two labels, the first goes to Button2 and the second to
                    // Button3; any other count leaves the texts unchanged.
                    List<string> buttons = StringUtilities.SplitByComma(((StandardFormViewSpec)ViewSpec).ButtonLabels);
                    if (buttons.Count == 2) {
                        winForm.Button2.Text = buttons[0];
                        winForm.Button3.Text = buttons[1];
                    }
                }
                #endregion

                #region Size
                // Non-manual size types take width and height from the shared
                // StandardFormViewSpec.WindowSizes table; Manual uses the spec's own Width and
                // Height.
                Size sz = new Size();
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

                    // With a manual size, button labels are placed again after the preset blocks,
                    // and two labels go to Button2 then Button1. Button types whose branch above
                    // already placed the labels are skipped here.
                    bool labelsPlaced = spec.FormButtonType == StandardFormButtonType.CancelButton2Button3 || spec.FormButtonType == StandardFormButtonType.Button1Button2Button3 || spec.FormButtonType == StandardFormButtonType.Button1Button2;
                    // For example, an OKOnly form with a manual size and labels "Yes,No" ends with
                    // Button2 "Yes" and Button1 "No". A single label, or four or more, changes
                    // nothing.
                    List<string> buttons = labelsPlaced ? new List<string>() : StringUtilities.SplitByComma(((StandardFormViewSpec)ViewSpec).ButtonLabels);
                    if (buttons.Count == 2) {
                        winForm.Button2.Text = buttons[0];
                        winForm.Button1.Text = buttons[1];
                    }
                    else if (buttons.Count == 3) {
                        winForm.Button1.Text = buttons[0];
                        winForm.Button3.Text = buttons[1];
                        winForm.Button2.Text = buttons[2];
                    }
                }
                
                // The size goes to the proxy's Width and Height here, not straight to the form; it
                // is also copied into the spec's start size below.
                this.Width = sz.Width;
                this.Height = sz.Height; 
                #endregion

                #region Position
                // ScreenCentered maps to CenterScreen and ApplicationCentered to CenterParent. Any
                // other non-manual type leaves StartPosition unchanged and pt at (0,0). Manual
                // takes the spec's start coordinates.
                Point pt = new Point();
                bool centered = false;
                if (spec.FormPositionType != StandardFormPositionType.Manual)
                {
                    if (spec.FormPositionType == StandardFormPositionType.ScreenCentered)
                    {
                        centered = true;
                        winForm.StartPosition = FormStartPosition.CenterScreen;
                    }
                    else if (spec.FormPositionType == StandardFormPositionType.ApplicationCentered)
                    {
                        centered = true;
                        winForm.StartPosition = FormStartPosition.CenterParent;
                    }
                }
                else
                {
                    pt.X = spec.WindowStartX;
                    pt.Y = spec.WindowStartY;
                }
                // The computed start state is written back to the spec. For non-manual positions,
                // WindowStartX and WindowStartY become 0, and a manual position is written back
                // unchanged.
                spec.WindowStartCentered = centered;

                spec.WindowStartWidth = sz.Width;
                spec.WindowStartHeight = sz.Height;
                spec.WindowStartX = pt.X;
                spec.WindowStartY = pt.Y; 
                #endregion

                #region Styles
                // A resizable form gets a sizable border and a grip. Otherwise the border is
                // fixed, and both the minimum and maximum size are pinned to sz, so the window
                // keeps exactly that size.
                Boolean resizable = spec.IsResizable;
                winForm.SizeGripStyle = resizable ? SizeGripStyle.Show : SizeGripStyle.Hide;
                winForm.FormBorderStyle = resizable ? FormBorderStyle.Sizable : FormBorderStyle.FixedSingle;
                if (!resizable)
                {
                    winForm.MinimumSize = winForm.MaximumSize = sz;
                }
                winForm.ControlBox = spec.ControlBox; 
                #endregion

                #region Checkboxes
                // The checkbox is configured only when both the key and the label are non-empty;
                // otherwise its label and state are left as they were.
                if (!string.IsNullOrEmpty(spec.AuxCheckboxKey) && !string.IsNullOrEmpty(spec.AuxCheckBoxLabel))
                {
                    winForm.AuxCheckboxLabel = spec.AuxCheckBoxLabel;
                    winForm.IsAuxCheckboxChecked = spec.AuxCheckboxIsChecked;
                } 
                #endregion

                // The title passes through the proxy's Label property, and the form text is read
                // back from Label, so the window shows whatever the Label getter returns for
                // CurrentTitle.
                FormWinProxy p = this;
                string text = ((FormViewSpec)ViewSpec).CurrentTitle;
                p.Label = text;
                winForm.Text = p.Label;

                if (isMessage(spec)) // Wrap as framed Message inside this (same) dialog, instead of changing its title.
                    winForm.ShowAsMessage(iconOf(spec.FormType));
            }
        }

        /// <summary>
        /// Exact, case-sensitive match on the spec name; only these two names are shown as
        /// messages.
        /// </summary>
        static bool isMessage(StandardFormViewSpec spec) =>
            spec.Name == "MessageDialog" ||
            spec.Name == "AlertDialog";

        /// <summary>
        /// Alert becomes Warning, Error becomes Error, Question becomes Question and Input becomes
        /// Info. Manual and every other type get no icon.
        /// </summary>
        static MessageIcon iconOf(StandardFormType type) {
            switch (type) {
                case StandardFormType.Alert: return MessageIcon.Warning;
                case StandardFormType.Error: return MessageIcon.Error;
                case StandardFormType.Question: return MessageIcon.Question;
                case StandardFormType.Input: return MessageIcon.Info;
                default: return MessageIcon.None;
            }
        }

        /// <summary>
        /// Public entry that forwards a button press to the spec with the caller's fireEvent flag;
        /// the form's own handler always passes true.
        /// </summary>
        public virtual void FireDialogButtonPressed( String button, Boolean fireEvent) {
        	((StandardFormViewSpec)this.ViewSpec).FireDialogButtonPressed(button, fireEvent);
        }

        /// <summary>
        /// Public entry that forwards a checkbox state to the spec with the caller's fireEvent
        /// flag.
        /// </summary>
        public virtual void FireDialogAuxCheckboxChanged( Boolean isChecked, Boolean fireEvent) {
        	((StandardFormViewSpec)this.ViewSpec).FireDialogAuxCheckboxChanged(isChecked, fireEvent);
        }

        /// <summary>
        /// After the base layout pass, resumes the form's layout with the m_suspendId token.
        /// </summary>
        public override void DoLayout()
        {
            base.DoLayout();
            ControlUtilities.MonitoredResumeLayout(m_standForm, m_suspendId);
        }

        /// <summary>
        /// Returns true whatever the base call did.
        /// </summary>
        public override bool ActivateElement()
        {
            base.ActivateElement();
            return true;
        }
    }
} 
