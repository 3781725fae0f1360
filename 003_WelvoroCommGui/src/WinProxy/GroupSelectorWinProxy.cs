/*
 * Shows a group of child inputs as choices, pairing each with a radio button in a two-column table
 * when the spec asks for table layout and mutual exclusion. Add appends a row per child and fills
 * three parallel structures, the radio list, the input list and the radio-to-index map, so index i
 * in each refers to the same choice. A radio click stores the chosen index and the child's GUID on
 * both this proxy and its ViewSpec, then fires the group choice selection. Refresh pushes the
 * selection back onto the radios and availability onto their Enabled state, with clicks ignored
 * meanwhile.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using DynamicTypeDescriptor;
using System.Windows.Forms;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Commands;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.WinProxy;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Extensions;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class GroupSelectorWinProxy : PanelWinProxy
    {
        /// <summary>
        /// m_radios and m_inputs line up by index, and m_radioPos gives each radio's index.
        /// </summary>
        List<RadioButton> m_radios;
        List<IControlProxy> m_inputs;
        Dictionary<RadioButton, int> m_radioPos;

        public override bool CanHaveLabel
        {
            get
            {
                return false;
            }
        }

        public override bool HasVisible
        {
            get
            {
                return true;
            }
        }

        public override bool HasEnabled
        {
            get
            {
                return true;
            }
        }

        public override bool HasExpanded
        {
            get
            {
                return false;
            }
        }

        public override bool HasChecked
        {
            get
            {
                return true;
            }
        }

        public override bool HasSelected
        {
            get
            {
                return true;
            }
        }

        public override bool HasTextFont
        {
            get
            {
                return true;
            }
        }

        public override bool HasTextColor
        {
            get
            {
                return true;
            }
        }

        public GroupSelectorWinProxy() : base()
        {
            m_radios = new List<RadioButton>();
            m_radioPos = new Dictionary<RadioButton, int>();
            m_inputs = new List<IControlProxy>();
        }

        protected override void constructControls()
        {
            // Only table layout builds its own table here, suspending its layout until DoLayout.
            // Other layouts keep the controls the base builds.
            if (((GroupSelectorViewSpec)this.ViewSpec).GroupSelectorLayoutType == GroupSelectorLayout.TableLayout)
            {
                DynamicGroupSelectorTableLayoutPanel tableLayoutPanelControl = new DynamicGroupSelectorTableLayoutPanel();
                m_suspendId = ControlUtilities.MonitoredSuspendLayout(tableLayoutPanelControl);
                this.m_control = this.m_container = tableLayoutPanelControl;
            }
            base.constructControls();
        }

        protected override void initializeControls()
        {
            base.initializeControls();

            TableLayoutPanel tableLayoutPanelControl = (TableLayoutPanel)m_control;
            tableLayoutPanelControl.Dock = DockStyle.None;
            tableLayoutPanelControl.Name = "GroupSelectorWinProxy: " + ViewSpec.Name;
            tableLayoutPanelControl.AutoScroll = true;
            // New children add rows rather than columns.
            tableLayoutPanelControl.GrowStyle = TableLayoutPanelGrowStyle.AddRows;

            // The choice lists are cleared whenever controls are reinitialized, so indices restart
            // at 0.
            m_radios.Clear();
            m_inputs.Clear();
            m_radioPos.Clear();

            // Column 0 holds the radios at the spec's fixed label width, and column 1 takes all
            // remaining width for the inputs.
            tableLayoutPanelControl.ColumnCount = 2;
            tableLayoutPanelControl.ColumnStyles.Clear();
            tableLayoutPanelControl.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, ((GroupSelectorViewSpec)this.ViewSpec).LabelColumnSize));
            tableLayoutPanelControl.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100));
        }

        public override void Add(IControlProxy child)
        {
            base.Add(child);

            GroupSelectorViewSpec spec = (GroupSelectorViewSpec)this.ViewSpec;
            if (spec.GroupSelectorLayoutType == GroupSelectorLayout.TableLayout)
            {
                TableLayoutPanel tableLayoutPanelControl = (TableLayoutPanel)m_control;
                // Radios are made only for mutually exclusive groups; otherwise the child is added
                // by the base alone.
                if (spec.IsMutuallyExclusive)
                {
                    Control control = (Control)child.RawControl;
                    RadioButton radio = new RadioButton();
                    radio.Text = child.ViewSpec.Label;
                    radio.Dock = DockStyle.Top;
                    radio.ImageAlign = System.Drawing.ContentAlignment.TopLeft;
                    radio.TextAlign = System.Drawing.ContentAlignment.TopLeft;
                    m_radios.Add(radio);
                    m_inputs.Add(child);
                    // The recorded index is the radio's position in m_radios, which matches the
                    // input's position in m_inputs.
                    m_radioPos[radio] = m_radios.Count - 1;

                    // Each choice takes the next row, with the radio in column 0 and the child's
                    // control beside it in column 1.
                    int row = tableLayoutPanelControl.RowCount;
                    tableLayoutPanelControl.RowCount += 1;
                    tableLayoutPanelControl.RowStyles.Add(new RowStyle(SizeType.AutoSize, 0));

                    tableLayoutPanelControl.Controls.Add(radio, 0, row);
                    tableLayoutPanelControl.Controls.Add(control, 1, row);

                    radio.Click += new EventHandler(radio_Click);
                }
            }
        }

        private void radio_Click(object sender, EventArgs e)
        {
            // Skips clicks raised while Refresh is updating the radios.
            if (this.m_dontHandleRadioClicks)
            {
                return;
            }

            RadioButton radio = (RadioButton)sender;

            this.SelectedIndex = m_radioPos[radio];
            IControlProxy input = m_inputs[this.SelectedIndex];
            this.SelectedId = input.ViewSpec.GUID;

            // The selection is copied to the ViewSpec before the event fires, so handlers see the
            // new index and id.
            this.ViewSpec.SelectedIndex = this.SelectedIndex;
            this.ViewSpec.SelectedId = this.SelectedId;

            GroupSelectorViewSpec spec = (GroupSelectorViewSpec)ViewSpec;
            spec.FireGroupChoiceSelection(this.SelectedId, true);
        }

        public override void Reset()
        {
            base.Reset();
            // A negative selection, or one greater than the radio count, falls back to the first
            // choice.
            if (this.SelectedIndex < 0 || m_radios.Count < this.SelectedIndex)
            {
                this.SelectedIndex = 0;
            }
        }

        private bool m_dontHandleRadioClicks = false;

        public override void Refresh()
        {
            // The flag stays set for the whole refresh, including base.Refresh, and is cleared at
            // the end.
            m_dontHandleRadioClicks = true;
            if (this.ViewSpec.Enabled && this.ViewSpec.Visible && this.SelectedIndex >= 0 && m_radios.Count > this.SelectedIndex)
            {
                RadioButton selected = m_radios[this.SelectedIndex];
                IControlProxy selectedProxy = m_inputs[this.SelectedIndex];
                // An unavailable selected input gets its spec enabled and its radio disabled. The
                // loop below then sets each radio's Enabled from its input's availability.
                if (!selectedProxy.ViewSpec.IsAvailable)
                {
                    selectedProxy.ViewSpec.Enabled = true;
                    selected.Enabled = false;
                }
                for (int i = 0; i < m_radios.Count; i++)
                {
                    RadioButton radio = m_radios[i];
                    IControlProxy proxy = m_inputs[i];
                    radio.Enabled = proxy.ViewSpec.IsAvailable;
                }
                // Only the selected radio ends up checked.
                foreach (RadioButton radio in m_radios)
                {
                    bool unselected = radio != selected;
                    radio.Checked = !unselected;
                }
            }
            else
            {
                // A disabled or hidden group, or a selection out of range, shows no radio checked.
                foreach (RadioButton radio in m_radios)
                {
                    radio.Checked = false;
                }
            }
            base.Refresh();
            m_dontHandleRadioClicks = false;
        }

        public override void DoLayout()
        {
            // Resumes layout after the base layout, using the id from constructControls.
            base.DoLayout();
            if (m_container != null)
            {
                ControlUtilities.MonitoredResumeLayout((Control)m_container, m_suspendId);
            }
        }
    }
}
