/*
 * Shows a list of string choices in a drop-down list ComboBox and reports the chosen value to the
 * view spec. The choices, the labels and the available choices arrive as comma-separated strings
 * and are stored as lists. Refresh rebuilds the combo items from m_choices, labels them through
 * the label map built by updateLabelMap, and keeps the user's current choice selected when it
 * still exists. Value maps between a choice string and the combo's selected index. While the combo
 * is refilled or its selection is set in code, the SelectedIndexChanged handler is detached and
 * then attached again. When the handler is attached, a selection change calls FireValueChanged on
 * the spec.
 */
using System;
using System.Collections.ObjectModel;
using System.Collections.Generic;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using System.Linq;

using Welvoro;
using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;

using Welvoro.Comm.Utils;
using Welvoro.Comm.Singletons;

using Guids = Welvoro.Comm.Guids;
using Welvoro.Comm.Gui.Utils;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class ChoiceWinProxy : StringWinProxy, IChoiceView, IValue<string>
    {
        #region Attributes

        /// <summary>
        /// When this list is not empty, labels are paired with its entries instead of with
        /// m_choices.
        /// </summary>
        protected List<string> m_availableChoices;
		protected List<string> m_choiceLabels;
		protected List<string> m_choices;
		/// <summary>
		/// Maps a choice value to the text shown for it. Rebuilt on each Refresh.
		/// </summary>
		protected Dictionary<string, string> m_labelMap;
		/// <summary>
		/// A copy of the label map as it was before the last rebuild. It stays null until
		/// updateLabelMap has run once.
		/// </summary>
		protected Dictionary<string, string> m_lastLabelMap;

		private ComboBox m_combo;

        #endregion

        #region Public

        #region Designer Properties

        /// <summary>
        /// Returns the currently active Choices
        /// </summary>
        [Category("Choice"), Description(".")]
		public virtual string AvailableChoices
		{
			// The getters join the list back into one string and the setters replace the list with
			// a freshly split one. Nothing is applied to the combo until Refresh runs.
			get { return StringUtilities.JoinByComma(m_availableChoices); }
			set { m_availableChoices = StringUtilities.SplitByComma(value); }
		}

		[Category("Choice"), Description(".")]
		public virtual string Choices
		{
			get { return StringUtilities.JoinByComma(m_choices); }
			set { m_choices = StringUtilities.SplitByComma(value); }
		}

		[Category("Choice"), Description(".")]
		public virtual string ChoiceLabels
		{
			get { return StringUtilities.JoinByComma(m_choiceLabels); }
			set { m_choiceLabels = StringUtilities.SplitByComma(value); }
		}

        [Category("DEBUG"), Description("Debugging information.")]
        public bool IsComboAttached
        {
            get { return m_cmbIsAttached; }
        }

        #endregion

        #region Constructors
        public ChoiceWinProxy()
		{
            m_choiceLabels = new List<string>();
            m_availableChoices = new List<string>();
			m_choices = new List<string>();
			m_labelMap = new Dictionary<string, string>();
		}
		#endregion

        #endregion

        #region Proxy

        #region Proxy Properties

        public override bool CanHaveLabel { get { return true; } }
        public override bool HasVisible { get { return true; } }
        public override bool HasEnabled { get { return true; } }
        public override bool HasExpanded { get { return false; } }
        public override bool HasChecked { get { return false; } }
        public override bool HasSelected { get { return true; } }
        public override bool HasTextFont { get { return true; } }
        public override bool HasTextColor { get { return true; } }
        public override string Value
        {
            get
            {
                if (m_control is ComboBox)
                {
                    // The combo holds one item per entry of m_choices, in the same order, so the
                    // selected index also indexes the split Choices list. Nothing selected gives
                    // -1, which returns an empty string.
                    var items = StringUtilities.SplitByComma(Choices);
                    var ix = ((ComboBox)m_control).SelectedIndex;
                    if (ix >= 0 && ix < items.Count) { return items[ix]; }
                    return String.Empty;
                }
                return base.Value;
            }
            set
            {
                if (m_control is ComboBox)
                {
                    var combo = (ComboBox)m_control;
                    DetachEvents(ControlProxyMethods.Xtra3);
                    // Searches the items for the first whose ChoiceValue equals value. If none
                    // matches, count ends equal to Items.Count and the current selection stays as
                    // it is.
                    int count = 0;
                    foreach(ChoiceItemData choice in combo.Items)
                    {
                        if (choice.ChoiceValue == value) break;
                        count++;
                    }
                    if (count >= 0 && count < combo.Items.Count) {
                        combo.SelectedIndex = count;
                    }
                    AttachEvents(ControlProxyMethods.Xtra3);
                    return;                    
                }
                base.Value = value;
            }
        }

        #endregion
        #region Proxy Methods

        protected override void initializeControls()
        {
            if (null != m_combo)
                m_combo.DropDownStyle = ComboBoxStyle.DropDownList;
        }

        protected override void constructControls()
        {
            // A subclass that sets m_control before calling this method keeps its own control, and
            // m_combo stays null. The null checks on m_combo elsewhere cover that case.
            if (m_control == null)
            {
                m_combo = new ComboBox();
                m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_combo);

                m_control = m_combo;

            }

            base.constructControls();
        }

        /// <summary>
        /// Parses the labels given and updates the existing label map.
        /// </summary>
        protected virtual void updateLabelMap()
        {
            // Only labels at positions that also exist in the key list are used. Example: choices
            // "a,b,c" with labels "A,B" give a→A and b→B, and c later shows as "c". A repeated key
            // keeps its last label.
            m_lastLabelMap = new Dictionary<string, string>(m_labelMap);

            m_labelMap.Clear();
            // labels are now correlated to available choices if any are present.
            // otherwise, they are correlated to the possible choices
            if (m_availableChoices.Count > 0)
            {
                // The shorter list sets the count, so surplus labels or surplus choices are
                // ignored.
                int count = Math.Min(m_choiceLabels.Count, m_availableChoices.Count);
                for (int i = 0; i < count; i++)
                {
                    m_labelMap[m_availableChoices[i]] = m_choiceLabels[i];
                }
            }
            else
            {
                int count = Math.Min(m_choiceLabels.Count, m_choices.Count);
                for (int i = 0; i < count; i++)
                {
                    m_labelMap[m_choices[i]] = m_choiceLabels[i];
                }
            }


        }
        public override void Refresh()
        {
            base.Refresh();
            if (!(m_control is ComboBox)) return;

            // Unhooks the selection handler, when the base allows it, so clearing and refilling
            // the combo does not fire value changes.
            DetachEvents(ControlProxyMethods.Refresh);
            ComboBox combo = (ComboBox)m_control;

            //capture the currently selected choice
            int curSelected = combo.SelectedIndex;
            string selectedChoice = "";
            if (curSelected != -1)
            {
                selectedChoice = ((ChoiceItemData)combo.SelectedItem).ChoiceValue;
            }
            // The selection is found again by value, not by index. A choice that was removed
            // leaves the combo with nothing selected.
            curSelected = -1;


            //clear the combo, reset the labels and
            //populate the combo with the new labels
            combo.Items.Clear();
            // The map must be rebuilt before the loop, which reads it for each display text.
            updateLabelMap();

            //Fill the combo with choices
            foreach (string choice in m_choices)
            {
                string display = m_labelMap.ContainsKey(choice) ? m_labelMap[choice] : choice;
                ChoiceItemData item = new ChoiceItemData(choice, display);
                combo.Items.Add(item);
                if (selectedChoice == choice)
                {
                    // If choices repeat, the last matching item wins.
                    curSelected = combo.Items.Count - 1; //points to the current choice                        
                }
            }

            //Update the Selection
            if (curSelected >= 0 && curSelected < m_choices.Count)
            {
                combo.SelectedIndex = curSelected;
            }


            AttachEvents(ControlProxyMethods.Refresh);
        }


        #region Events
        public override void AttachEvents(ControlProxyMethods attacher)
        {
            base.AttachEvents(attacher);

            // The flag stops a second subscription of the handler. The null check skips subclasses
            // that never created m_combo.
            if (CanAttach() && m_cmbIsAttached == false && null != m_combo)
            {
                m_cmbIsAttached = true;
                m_isActive = true;
                m_combo.SelectedIndexChanged += new EventHandler(combo_SelectedIndexChanged);
            }
        }

        public override void DetachEvents(ControlProxyMethods detacher)
        {
            base.DetachEvents(detacher);

            if (CanDetach() && m_cmbIsAttached == true && null != m_combo)
            {
                m_cmbIsAttached = false;
                m_isActive = false;
                // A new delegate for the same target and method compares equal to the one that was
                // added, so this removes the earlier subscription.
                m_combo.SelectedIndexChanged -= new EventHandler(combo_SelectedIndexChanged);
            }
        }
        #endregion
        #region Events

        #endregion

        #region Structure


        #endregion

        #region Display

        public override void DoLayout()
        {
            base.DoLayout();
            if (m_combo != null)
                ControlUtilities.MonitoredResumeLayout(m_combo, m_suspendId);
        }


        #endregion

        #endregion

        /// <summary>
        /// Fires for every index change while attached, including one made by the user.
        /// </summary>
        private void combo_SelectedIndexChanged(object sender, EventArgs e)
        {
            ((IValueSpec)ViewSpec).FireValueChanged(true);
        }

        #endregion
        #region Methods

        public override Rectangle GetChildrenArea()
        {
            // An empty rectangle is returned when the control is not a ComboBox.
            Rectangle Map = new Rectangle();
            if (m_control is ComboBox)
            {
                return ((ComboBox)m_control).ClientRectangle;
            }
            return Map;
        }
        #endregion

        #region Debugging

        /// <summary>
		/// Represents an item in the combobox.
		/// </summary>
		public class ChoiceItemData
		{

			private string m_choiceValue;

			public string ChoiceValue
			{
				get { return m_choiceValue; }
			}

			private string m_choiceDisplay;

			public string ChoiceDisplay
			{
				get { return m_choiceDisplay; }
				set { m_choiceDisplay = value; }
			}

			/// <summary>
			/// The value is fixed once created. Only the display text can be changed later.
			/// </summary>
			public ChoiceItemData(string value, string display)
			{
				m_choiceValue = value;
				m_choiceDisplay = display;
			}

			/// <summary>
			/// The ComboBox shows an item by its ToString, so the label is displayed while the
			/// value is kept apart.
			/// </summary>
			public override string ToString()
			{
				return m_choiceDisplay;
			}
		}

        #endregion
        #region Collection&Draw
        /// <summary>
        /// Guards AttachEvents and DetachEvents against a second subscribe or unsubscribe.
        /// </summary>
        private bool m_cmbIsAttached;
        #endregion
    }

}
