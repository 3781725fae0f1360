/*
 * Extends the choice proxy with a composite control that has a combo box and a button. The choice
 * string is stored as written and pushed into the combo at once, while the event handlers are
 * detached. The selected index is mapped back to a choice string by splitting that same string. A
 * selection change fires a value change on the spec, and a button click fires Checked. Because
 * m_control is set before the base constructControls runs, the base ComboBox is never created, and
 * the inherited Refresh and combo handlers skip their work.
 */
using System;
using System.Collections.ObjectModel;
using System.Drawing.Design;
using System.Windows.Forms;
using System.ComponentModel;
using System.Linq;

using Welvoro;
using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.ViewSpecs;

using Welvoro.Comm.Utils;
using Welvoro.Comm.Singletons;

using Guids = Welvoro.Comm.Guids;
using Welvoro.Comm.Gui.Utils;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class ComboAndButtonWinProxy : ChoiceWinProxy
    {
        #region Attributes
        /// <summary>
        /// The raw comma-separated choice string. Never null after construction or after any set.
        /// </summary>
        private string m_curChoices;

        #endregion

        #region Public


		public override string Choices
		{
			get { return m_curChoices; }
			set
			{	
				// Handlers are unhooked while the items are replaced, so refilling the combo does
				// not raise a selection event.
				DetachEvents(ControlProxyMethods.PullDownValues);


				if (value == null)
				{ m_curChoices = string.Empty; }
				else
				{ m_curChoices = value; }
				// A null choice string becomes an empty one, which fills the combo from the split
				// of an empty string.
				m_comb.SetComboItems(StringUtilities.SplitByComma(m_curChoices));


				AttachEvents(ControlProxyMethods.PullDownValues);

			}
		}

        #region Designer Properties

        [Category("DEBUG"), Description("Debugging information.")]
        public bool IsComboButtonAttached
        {
            get { return m_cmbAndBtnAttached; }
        }

        [Category("DEBUG"), Description("Debugging information.")]
        public bool ButtonVisible
        {
            // Reads the button directly, so it is only valid after constructControls.
            get { return m_comb.Button.Visible; }
            set { m_comb.Button.Visible = value; }
        }

        #endregion

        #region Constructors
        public ComboAndButtonWinProxy()
            : base()
        {
            m_curChoices = string.Empty;
        }

        #endregion



        #endregion

        #region Proxy

        #region Proxy Properties

        public override bool CanHaveLabel { get { return true; } }
        public override bool HasVisible { get { return true; } }
        public override bool HasEnabled { get { return true; } }
        public override bool HasExpanded { get { return false; } }
        public override bool HasChecked { get { return true; } }
        public override bool HasSelected { get { return false; } }
        public override bool HasTextFont { get { return true; } }
        public override bool HasTextColor { get { return true; } }

        public override string Value
        {
            get 
            {
				// Empty choices or any control other than ComboAndButton give an empty string.
				// Otherwise the selected index indexes the split choice list, and -1 also gives an
				// empty string.
				if (!string.IsNullOrEmpty(Choices) && m_control is ComboAndButton)
				{
                    var items = StringUtilities.SplitByComma(Choices);
                    var ix = ((ComboAndButton)m_control).Combo.SelectedIndex;
                    if (ix >= 0 && ix < items.Count) { return items[ix]; }
                }
				return string.Empty;
            }
            set
            {
                ComboBox combo = (m_control as ComboAndButton).Combo;
                DetachEvents(ControlProxyMethods.Reset);
                
                // FindString matches the start of an item's text without regard to case and
                // returns -1 when nothing matches. Assigning -1 clears the selection.
                var count = combo.FindString(value);
                combo.SelectedIndex = count;
                
                AttachEvents(ControlProxyMethods.Reset);
            }
        }

        #endregion
        #region Proxy Methods

        protected override void constructControls()
        {

            m_comb = new ComboAndButton();
            m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_comb);
            // m_control is set before base.constructControls, so the base creates no ComboBox of
            // its own.
            m_control = m_comb;
            base.constructControls();
        }

        protected override void initializeControls()
        {
            base.initializeControls();
        }

        #region Events

        public override void AttachEvents(ControlProxyMethods attacher)
        {
            base.AttachEvents(attacher);

            // Both handlers are added together under one flag, so repeated attach calls never add
            // them twice.
            if (CanAttach() && m_cmbAndBtnAttached == false)
            {
                m_cmbAndBtnAttached = true;
                m_isActive = true;

                m_comb.OnSelectedIndexChanged += new SelectedIndexChanged(comp_OnSelectedIndexChanged);
                m_comb.OnChooseButtonClick += new ChooseButtonClick(comp_OnChooseButtonClick);

            }
        }


        public override void DetachEvents(ControlProxyMethods detacher)
        {
            base.DetachEvents(detacher);

            if (CanDetach() && m_cmbAndBtnAttached == true)
            {
                m_cmbAndBtnAttached = false;
                m_isActive = false;

                m_comb.OnSelectedIndexChanged -= new SelectedIndexChanged(comp_OnSelectedIndexChanged);
                m_comb.OnChooseButtonClick -= new ChooseButtonClick(comp_OnChooseButtonClick);
            }
        }

        #endregion

        /// <summary>
        /// The button is reported as a Checked event on the spec, not as a value change.
        /// </summary>
        private void comp_OnChooseButtonClick(object sender, EventArgs e)
        {
            ViewSpec.FireChecked(true);
        }

        private void comp_OnSelectedIndexChanged(object sender, EventArgs e)
        {
            ((IValueSpec)ViewSpec).FireValueChanged(true);
        }


        #region Structure

        public override void Add(IControlProxy child)
        { }

        #endregion

        #region Display


        #region Panels

        #endregion

        /// <summary>
        /// Used to activate body explorer items, given by the activate procedure's ref element
        /// </summary>
        /// <returns>success</returns>
        public override bool ActivateElement()
        {
            //do nothing at terminal levels
            return true;
        }

        #endregion

        #endregion
        #endregion
        #region Collection&Draw
        ComboAndButton m_comb;
        #endregion

        #region Debugging

        private bool m_cmbAndBtnAttached;
        #endregion

        /// <summary>
        /// Resumes this control's layout before the base layout runs, which is the reverse of the
        /// order used by ChoiceWinProxy.
        /// </summary>
        public override void DoLayout()
        {
            if (m_comb != null)
                ControlUtilities.MonitoredResumeLayout(m_comb, m_suspendId);
            base.DoLayout();
        }

    }
}
