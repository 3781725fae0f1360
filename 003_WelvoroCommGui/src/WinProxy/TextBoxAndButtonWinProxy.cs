/*
 * Wraps a text box paired with a choose button as a string-valued proxy. Value reads and writes
 * the inner text box's text. Typing in the box and pressing the button are turned into
 * value-changed and checked events on the view spec. Layout is suspended when the composite is
 * built in constructControls and resumed in DoLayout, so those two calls must pair up. The
 * handlers are hooked in AttachEvents and unhooked in DetachEvents, and m_isTextCompAttached
 * ensures each happens only once.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class TextBoxAndButtonWinProxy : StringWinProxy
    {
        private TextBoxAndButton m_textcomp;
        /// <summary>
        /// True while the button-click and TextChanged handlers are hooked on m_textcomp, so
        /// repeated attach or detach calls add or remove them only once.
        /// </summary>
        private bool m_isTextCompAttached;

        [Category("DEBUG")]
        [Description("Debugging information.")]
        public bool IsTextButtonAttached
        {
            get { return m_isTextCompAttached; }
        }

        public override bool HasKeyStrokeEvents
        {
            get { return false; }
        }
        public override bool CanHaveLabel
        {
            get { return true; }
        }
        public override bool HasVisible
        {
            get { return true; }
        }
        public override bool HasEnabled
        {
            get { return true; }
        }
        public override bool HasExpanded
        {
            get { return false; }
        }
        public override bool HasChecked
        {
            get { return true; }
        }
        public override bool HasSelected
        {
            get { return false; }
        }
        public override bool HasTextFont
        {
            get { return true; }
        }
        public override bool HasTextColor
        {
            get { return true; }
        }

        //Gets or Sets the text of the text box
        public override string Value
        {
            get
            {
                return m_textcomp.TextBoxCtrl.Text;
            }
            set
            {
                // Writing only on a difference means that assigning the current text again raises
                // no TextChanged, and so no FireValueChanged.
                if (m_textcomp.TextBoxCtrl.Text != value)
                    m_textcomp.TextBoxCtrl.Text = value;
            }
        }


        protected override void constructControls()
        {
            TextBoxAndButton textBoxButtonComp = new TextBoxAndButton();
            // The suspend id is kept so that DoLayout resumes exactly this suspension; the
            // composite stays suspended until then.
            m_suspendId = ControlUtilities.MonitoredSuspendLayout(textBoxButtonComp);

            textBoxButtonComp.AutoSize = false;
            textBoxButtonComp.AutoSizeMode = AutoSizeMode.GrowAndShrink;
            // The one composite serves as control, container and typed field, so base-class code
            // working on m_control or m_container acts on it.
            m_control = m_container = m_textcomp = textBoxButtonComp;

            base.constructControls();
        }

        protected override void initializeControls()
        {
            base.initializeControls();
        }

        public override void AttachEvents(ControlProxyMethods attacher)
        {
            base.AttachEvents(attacher);

            if (CanAttach())
                if (m_textcomp != null)
                    if (!m_isTextCompAttached)
                    {
                        // The flag is set before hooking, and m_isActive marks the proxy as live
                        // while its handlers are attached.
                        m_isTextCompAttached = true;
                        m_isActive = true;

                        m_textcomp.OnChooseButtonClick += comp_OnChooseButtonClick;
                        m_textcomp.TextBoxCtrl.TextChanged += TextBoxCtrl_TextChanged;
                    }
        }

        public override void DetachEvents(ControlProxyMethods detacher)
        {
            base.DetachEvents(detacher);

            if (CanDetach())
                if (m_textcomp != null)
                    if (m_isTextCompAttached)
                    {
                        m_isTextCompAttached = false;
                        m_isActive = false;

                        m_textcomp.OnChooseButtonClick -= comp_OnChooseButtonClick;
                        m_textcomp.TextBoxCtrl.TextChanged -= TextBoxCtrl_TextChanged;
                    }
        }

        /// <summary>
        /// If we want the control to change values when the text changes, we should use this.
        /// </summary>
        protected virtual void TextBoxCtrl_TextChanged(object sender, EventArgs e)
        {
            ((IValueSpec)ViewSpec).FireValueChanged(true);
        }

        //handle a mouse click on the button, used attached event
        private void comp_OnChooseButtonClick(object sender, EventArgs e)
        {
            onButtonPress();
        }

        //Fires the checked event, and a value change if the text was altered by it
        protected virtual void onButtonPress()
        {
            // The text is captured before FireChecked because checked handlers may write into the
            // box. Comparing afterwards decides whether a value change is also reported: "a"
            // before and "b" after also fires FireValueChanged, while "a" both times fires only
            // the checked event.
            string oldText = m_textcomp.TextBoxCtrl.Text;
            ViewSpec.FireChecked(true);
            if (oldText != m_textcomp.TextBoxCtrl.Text)
                ((IValueSpec)ViewSpec).FireValueChanged(true);
        }


        /// <summary>
        /// Left empty and does not call base.Add, so child proxies get no control placed inside the
        /// composite.
        /// </summary>
        public override void Add(IControlProxy child)
        {
        }

        public override bool ActivateElement()
        {
            return base.ActivateElement();
        }

        public override void DoLayout()
        {
            // Ends the suspension begun in constructControls before the base lays out.
            ControlUtilities.MonitoredResumeLayout(m_textcomp, m_suspendId);
            base.DoLayout();
        }
    }
}
