/*
 * Turns a ButtonViewSpec into one of several WinForms controls and routes their clicks and check
 * changes back to the spec. Under a toolbar, progress bar or status strip parent it builds a
 * ToolStripSplitButton, ToolStripDropDownButton or ToolStripButton. Elsewhere it builds a
 * LinkLabel for link buttons or a Button for non-toggling ones, and for toggling ones it leaves
 * m_control null so BooleanWinProxy builds a CheckBox drawn with button appearance.
 * constructControls, initializeControls, AttachEvents and DetachEvents repeat the same branch
 * order, so a new kind must be handled in all four. Refresh pushes labels and images from the
 * spec, and selection buttons show their chosen menu item instead.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class ButtonWinProxy : BooleanWinProxy
    {
        #region members...

        /// <summary>
        /// Kept apart from BooleanWinProxy's m_isBoolAttached so each layer attaches its own
        /// handlers once.
        /// </summary>
        bool m_btnAttached = false;

        #endregion

        #region Properties...

        public override bool Checked
        {
            get
            {
                // For a ToolStripButton the live state comes from the button itself; for any other
                // control the base getter is used, which reads the CheckBox only when there is
                // one.
                bool bc = base.Checked;
                if (HasChecked && RawControl is ToolStripButton) bc = ((ToolStripButton)RawControl).Checked;

                return bc;
            }
            set
            {
                // The base setter stores the value and updates the control only when it is a
                // CheckBox, so the ToolStripButton case is handled here.
                base.Checked = value;
                if (HasChecked && RawControl is ToolStripButton)
                {
                    ((ToolStripButton)RawControl).Checked = value;
                    m_hasSetChecked = true;
                }
            }
        }

        [Category("DEBUG"), Description("Debugging information.")]
        public bool IsButtonAttached { get { return m_btnAttached; } }

        public override bool HasScroll { get { return false; } }

        public override bool CanInitiateDragAndDrop { get { return true; } }

        public override bool CanHaveLabel { get { return false; } }

        public override bool HasVisible { get { return true; } }
        public override bool HasDocking { get { return true; } }
        public override bool HasEnabled { get { return true; } }

        public override bool HasExpanded { get { return false; } }
        public override bool HasChecked { get { return true; } }
        public override bool HasSelected { get { return true; } }

        public override bool HasTextFont { get { return true; } }
        public override bool HasTextColor { get { return true; } }

        #endregion

        #region Abstract Interface methods...

        protected override void constructControls()
        {
            // The proxy requires a ButtonViewSpec; any other spec type throws InvalidCastException
            // on this cast.
            ButtonViewSpec bspec = (ButtonViewSpec)ViewSpec;

            // The difference between a toolstrip embedded button and a PushButton control...
            if (ViewSpec.Parent is ToolBarViewSpec || ViewSpec.Parent is ProgressBarViewSpec || ViewSpec.Parent is StatusStripViewSpec)
            {
                // Inner buttons including drop down items...
                if (bspec.IsSplitButton)
                {
                    // The split check comes first, so a spec that is both a split and a selection
                    // button gets a split button.
                    ToolStripSplitButton button = new ToolStripSplitButton();
                    m_control = button;
                }
                else if (bspec.IsSelectionButton)
                {
                    ToolStripDropDownButton button = new ToolStripDropDownButton();
                    m_control = button;
                }
                else
                {
                    ToolStripButton button = new ToolStripButton();
                    m_control = button;
                }
            }
            else if (bspec.IsLinkButton)
            {
                // The link check is reached only outside toolstrip parents, so a link button under
                // a toolbar becomes a ToolStripButton.
                LinkLabel button = new LinkLabel();
                m_control = button;
            }
            else if (!bspec.CanToggle)
            {
                // Toggling buttons outside a toolstrip get no control here, so the base call below
                // builds the CheckBox.
                System.Windows.Forms.Button button = new System.Windows.Forms.Button();
                m_control = button;
            }

            // The base builds a CheckBox and sets m_cbox only when m_control is still null; for
            // every other control m_cbox stays null, and the base CheckBox event and label code
            // skips it.
            base.constructControls();
        }

        protected override void initializeControls()
        {
            ButtonViewSpec bspec = (ButtonViewSpec)ViewSpec;

            // The difference between a toolstrip embedded button and a PushButton control...
            if (ViewSpec.Parent is ToolBarViewSpec || ViewSpec.Parent is ProgressBarViewSpec || ViewSpec.Parent is StatusStripViewSpec)
            {
                // Can we overflow to the drop down menu of the toolbar?...
                if (bspec.StaysOnToolbar) ((ToolStripItem)m_control).Overflow = ToolStripItemOverflow.Never;

                // This button can contain other buttons, so we essentially have a menu item...
                if (m_control is ToolStripDropDownItem)
                {
                    // Inner button has a drop down or split button will pop a menu or will show the menu directly...
                    if (bspec.IsSplitButton)
                    {
                        ToolStripSplitButton button = (ToolStripSplitButton)m_control;
                        button.ToolTipText = bspec.Tooltip;

                        // Only RightMiddle moves the item to the right end of the strip; any other
                        // alignment keeps the default placement.
                        if (ViewSpec.Alignment == AlignmentTypes.RightMiddle) button.Alignment = ToolStripItemAlignment.Right;
                    }
                    else
                    {
                        ToolStripDropDownButton button = ((ToolStripDropDownButton)m_control);
                        button.ToolTipText = bspec.Tooltip;

                        if (ViewSpec.Alignment == AlignmentTypes.RightMiddle) button.Alignment = ToolStripItemAlignment.Right;
                    }
                }
                else
                {
                    ToolStripButton button = ((ToolStripButton)m_control);
                    // With CheckOnClick a toggling toolstrip button flips its Checked state on
                    // each click, which raises the CheckedChanged handled by btn_CheckedChanged.
                    button.CheckOnClick = bspec.CanToggle;
                    button.ToolTipText = bspec.Tooltip;
                    if (ViewSpec.Alignment == AlignmentTypes.RightMiddle) button.Alignment = ToolStripItemAlignment.Right;
                }
            }
            else if (bspec.IsLinkButton)
            {
                ((LinkLabel)m_control).Text = ViewSpec.Label;
            }
            else if (bspec.CanToggle)
            {
                // A toggling button outside a toolstrip is the base CheckBox drawn as a push
                // button with centred text.
                CheckBox button = ((CheckBox)m_control);
                button.Appearance = Appearance.Button;
                button.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            }
            else
            {
                // Nothing is set for a plain Button here; Refresh fills its text and image.
                System.Windows.Forms.Button button = ((System.Windows.Forms.Button)m_control);
            }

            base.initializeControls();
        }

        public override void AttachEvents(ControlProxyMethods attacher)
        {
            base.AttachEvents(attacher);
            if (CanAttach() && m_btnAttached == false)
            {
                m_btnAttached = true;
                m_isActive = true;

                // The difference between a toolstrip embedded button and a PushButton control...
                if(ViewSpec.Parent is ToolBarViewSpec || ViewSpec.Parent is ProgressBarViewSpec || ViewSpec.Parent is StatusStripViewSpec)
                    // This button can contain other buttons, so we essentially have a menu item...
                    if (m_control is ToolStripDropDownItem)
                    {
                        // Inner buttons...
                        if (((ButtonViewSpec)ViewSpec).IsSplitButton) ((ToolStripSplitButton)m_control).Click += new EventHandler(btn_Click);
                        else ((ToolStripDropDownButton)m_control).Click += new EventHandler(btn_Click);
                    }
                    else
                    {
                        ToolStripButton button = ((ToolStripButton)m_control);
                        
                        // Toggling toolstrip buttons take CheckedChanged for the state and Click
                        // for the press; non-toggling ones take MouseEnter for focus and Click.
                        if (((ButtonViewSpec)ViewSpec).CanToggle)
                        {
                            button.CheckedChanged += new EventHandler(btn_CheckedChanged);
                            button.Click += new EventHandler(togglebtn_Click);
                        }
                        else
                        {
                            button.MouseEnter += button_MouseEnter;

                            button.Click += new EventHandler(btn_Click);
                        }
                    }
                else
                {
                    // Toggling buttons outside a toolstrip get no handler here, because
                    // BooleanWinProxy.AttachEvents wires their CheckBox CheckedChanged.
                    if(((ButtonViewSpec)ViewSpec).IsLinkButton) ((LinkLabel)m_control).Click += new EventHandler(btn_Click);
                    else if (((ButtonViewSpec)ViewSpec).CanToggle == false) ((Button)m_control).Click += new EventHandler(btn_Click);
                }
            }
        }

        /// <summary>
        /// Mirrors AttachEvents branch for branch; removing a fresh EventHandler works because
        /// delegates are equal when they share target and method.
        /// </summary>
        public override void DetachEvents(ControlProxyMethods detacher)
        {
            base.DetachEvents(detacher);
            if (CanDetach() && m_btnAttached == true)
            {
                m_btnAttached = false;
                m_isActive = false;

                // The difference between a toolstrip embedded button and a PushButton control...
                if (ViewSpec.Parent is ToolBarViewSpec || ViewSpec.Parent is ProgressBarViewSpec || ViewSpec.Parent is StatusStripViewSpec)
                    // This button can contain other buttons, so we essentially have a menu item...
                    if (m_control is ToolStripDropDownItem)
                    {
                        // Inner buttons...
                        if (((ButtonViewSpec)ViewSpec).IsSplitButton) ((ToolStripSplitButton)m_control).Click -= new EventHandler(btn_Click);
                        else ((ToolStripDropDownButton)m_control).Click -= new EventHandler(btn_Click);
                    }
                    else
                    {
                        ToolStripButton button = ((ToolStripButton)m_control);

                        if (((ButtonViewSpec)ViewSpec).CanToggle)
                        {
                            button.CheckedChanged -= new EventHandler(btn_CheckedChanged);
                            button.Click -= new EventHandler(togglebtn_Click);
                        }
                        else
                        {
                            button.MouseEnter -= button_MouseEnter;

                            button.Click -= new EventHandler(btn_Click);
                        }
                    }
                else
                {
                    if (((ButtonViewSpec)ViewSpec).IsLinkButton) ((LinkLabel)m_control).Click -= new EventHandler(btn_Click);
                    else if (((ButtonViewSpec)ViewSpec).CanToggle == false) ((Button)m_control).Click -= new EventHandler(btn_Click);
                }
            }
        }

        // Delicate operations to allow keystrokes to be captured...
        void button_MouseEnter(object sender, EventArgs e)
        {
            ToolStripButton sp = (ToolStripButton)m_control;
            // When no form of the application is active, hovering focuses the button's parent
            // strip so it can receive keystrokes.
            if (Form.ActiveForm == null)
                sp.GetCurrentParent().Focus();
        }

        void togglebtn_Click(object sender, EventArgs e)
        {
            // A toggle click only fires Pressed; the value change is fired from btn_CheckedChanged
            // when CheckOnClick flips the state.
            if (IsGuiUpdatesEnabled() && ViewSpec.IsBusy == false)
            {
                ((ButtonViewSpec)ViewSpec).FirePressed(true);
            }

            return;
        }

        void btn_Click(object sender, EventArgs e)
        {
            if (IsGuiUpdatesEnabled() && ViewSpec.IsBusy == false)
            {
                ((ButtonViewSpec)ViewSpec).FirePressed(true);

                // FireValueChanged is raised only when the spec also implements IValueSpec.
                if (ViewSpec is IValueSpec) ((IValueSpec)ViewSpec).FireValueChanged(true);
            }

            return;
        }

        void btn_CheckedChanged(object sender, EventArgs e)
        {
            // The spec's Checked is updated even while GUI updates are disabled or the spec is
            // busy; only the notifications below are held back.
            ViewSpec.Checked = this.Checked;

            if (IsGuiUpdatesEnabled() && ViewSpec.IsBusy == false)
            {
                // FireChecked runs only when the button becomes checked, while the value change
                // fires on both check and uncheck.
                if (((ButtonViewSpec)ViewSpec).CanToggle && this.Checked) ViewSpec.FireChecked(true);

                ((IValueSpec)ViewSpec).FireValueChanged(true);
            }

            return;
        }

        #endregion

        public override void Add(IControlProxy child)
        {
            base.Add(child);

            // Menu items added to a split or drop-down button also go into its drop-down list
            // after the base has added them.
            if (m_control is ToolStripDropDownItem && child.RawControl is ToolStripMenuItem)
            {
                IViewSpec cspec = child.ViewSpec;
                ((ToolStripDropDownItem)m_control).DropDownItems.Add((ToolStripMenuItem)(child.RawControl));
            }
        }

        public override bool ActivateElement()
        {
            return true;
        }

        public override void Refresh()
        {
            base.Refresh();

            if (m_control is LinkLabel)
            {
                ((LinkLabel)m_control).Text = ViewSpec.Label;
            }
            // Regular button...
            else if (m_control is Button)
            {
                Button button = (Button) m_control;
                button.Text = ViewSpec.Label;

                ButtonViewSpec bspec = (ButtonViewSpec)ViewSpec;

                if (bspec.HasImage && !string.IsNullOrEmpty(bspec.ResourceId))
                {
                    IApplicationComm appComm = ViewSpec.CurrentContext.CurrentApplication;
                    button.Image = appComm.GetResourceAsImage(bspec.ResourceId);
                }
            }
            // Toolstrip button...
            else if (m_control is ToolStripItem)
            {
                ToolStripItem button = (ToolStripItem)m_control;

                ButtonViewSpec bspec = (ButtonViewSpec)ViewSpec;
                // A selection button shows the chosen menu item's image and label instead of its
                // own.
                if (bspec.IsSelectionButton)
                {
                    MenuItemViewSpec mspec = null;

                    // With no SelectedId the item at SelectedIndex among the MenuItemViewSpec
                    // children is used, so SelectedIndex 1 picks the second one; otherwise the
                    // item is looked up by its id.
                    if (string.IsNullOrEmpty(bspec.SelectedId)) mspec = ViewSpec.GetCommChildren<MenuItemViewSpec>(false)[SelectedIndex];
                    else mspec = SearchManager.Instance.GetGuidById<MenuItemViewSpec>(bspec.SelectedId, ViewSpec.CurrentContext);

                    if (mspec.HasImage && !string.IsNullOrEmpty(mspec.ResourceId))
                    {
                        // Should we have text as well as an image?...
                        if (!string.IsNullOrEmpty(mspec.Label)) button.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText;
                        else button.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;

                        IApplicationComm appComm = ViewSpec.CurrentContext.CurrentApplication;
                        button.Image = appComm.GetResourceAsImage(mspec.ResourceId);
                    }
                    else button.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;

                    // Either way, put in some text...
                    button.Text = mspec.Label;

                    // Returning here skips the button's own label and image and the toggle sync
                    // below.
                    return;
                }

                // With an image and a label the style is ImageAndText, with an image and no label
                // it is Image, and without an image resource it is Text.
                if (bspec.HasImage && !string.IsNullOrEmpty(bspec.ResourceId))
                {
                    // Should we have text as well as an image?...
                    if (!string.IsNullOrEmpty(ViewSpec.Label)) button.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.ImageAndText;
                    else button.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;

                    IApplicationComm appComm = ViewSpec.CurrentContext.CurrentApplication;
                    button.Image = appComm.GetResourceAsImage(bspec.ResourceId);
                }
                else button.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;

                // Either way, put in some text...
                button.Text = ViewSpec.Label;

                // On each refresh a toggling toolstrip button takes its checked state from the
                // spec.
                if (button is ToolStripButton && bspec.CanToggle) ((ToolStripButton)button).Checked = bspec.Checked;
            }
        }
    }
}
