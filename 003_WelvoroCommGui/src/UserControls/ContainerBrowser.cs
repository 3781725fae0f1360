/*
 * A split control: the left list shows Data's entries sorted by key, and the right panel holds
 * whatever editor the owner passes to SetEditorControl. The owner sets Data and SelectedIndex,
 * then calls RefreshControl. User selections update SelectedIndex and raise SelectionChanged, with
 * events muted while the list is rebuilt.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Gui.UserControls
{
    /// <summary>
    /// A list of a container's entries (name and description) beside the editor of the selected
    /// one. Choosing an entry raises SelectionChanged; double-clicking it raises EditChild.
    /// </summary>
    public class ContainerBrowser : UserControl
    {
        private readonly SplitContainer m_split;
        private readonly ListView m_list;
        private Dictionary<int, CBPair<string, string>> m_data = new Dictionary<int, CBPair<string, string>>();
        /// <summary>
        /// -1 means no entry; the value is a row position in the sorted list, not a Data key.
        /// </summary>
        private int m_selectedIndex = -1;
        /// <summary>
        /// True while RefreshControl rebuilds the list, so the selection it makes raises no event.
        /// </summary>
        private bool m_refreshing;

        public event OnEditChild EditChild;
        public event OnSelectionChanged SelectionChanged;

        public ContainerBrowser()
        {
            m_split = new SplitContainer { Dock = DockStyle.Fill, SplitterDistance = 180 };
            m_list = new ListView
            {
                Dock = DockStyle.Fill,
                View = View.Details,
                FullRowSelect = true,
                HideSelection = false,
                MultiSelect = false,
                HeaderStyle = ColumnHeaderStyle.Nonclickable
            };
            m_list.Columns.Add("Name", 100);
            m_list.Columns.Add("Description", 200);
            m_list.SelectedIndexChanged += list_SelectedIndexChanged;
            // Raised on any double-click in the list, without checking that a row is selected.
            m_list.DoubleClick += (s, e) => EditChild?.Invoke(this, EventArgs.Empty);
            m_split.Panel1.Controls.Add(m_list);
            Controls.Add(m_split);
        }

        /// <summary>The entries by index: name first, description second.</summary>
        public Dictionary<int, CBPair<string, string>> Data
        {
            get { return m_data; }
            set { m_data = value ?? new Dictionary<int, CBPair<string, string>>(); }
        }

        public int SelectedIndex
        {
            get { return m_selectedIndex; }
            // The value is only stored; the list shows it at the next RefreshControl.
            set { m_selectedIndex = value; }
        }

        /// <summary>Shows Data again and reselects SelectedIndex, raising no event.</summary>
        public void RefreshControl()
        {
            m_refreshing = true;
            m_list.BeginUpdate();
            m_list.Items.Clear();
            List<int> keys = new List<int>(m_data.Keys);
            // Rows follow ascending keys, and each row's Tag holds its key. Example: keys {5, 2,
            // 9} give rows 2, 5, 9, and SelectedIndex 1 selects key 5.
            keys.Sort();
            foreach (int key in keys)
                m_list.Items.Add(new ListViewItem(new[] { m_data[key].First, m_data[key].Second }) { Tag = key });
            // An index out of range, or -1, leaves no row selected.
            if (m_selectedIndex >= 0 && m_selectedIndex < m_list.Items.Count)
                m_list.Items[m_selectedIndex].Selected = true;
            m_list.EndUpdate();
            m_refreshing = false;
        }

        /// <summary>Puts the editor of the selected entry on the right.</summary>
        public void SetEditorControl(Control control)
        {
            m_split.Panel2.Controls.Clear();
            if (control != null)
            {
                control.Dock = DockStyle.Fill;
                m_split.Panel2.Controls.Add(control);
            }
        }

        private void list_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Deselection events, which have no selected rows, are ignored, so SelectedIndex keeps
            // the last chosen row.
            if (m_refreshing || m_list.SelectedIndices.Count == 0)
                return;
            m_selectedIndex = m_list.SelectedIndices[0];
            SelectionChanged?.Invoke(this, EventArgs.Empty);
        }
    }
}
