using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.UtilityControls;

namespace Welvoro.Comm.Gui.Forms
{
    /// <summary>
    /// Dialog that lets the user pick one object from a list; OK with a selection gives
    /// DialogResult.OK and SelectedItem.
    /// </summary>
    public class SelectComm<T> : Form where T : ICommBase
    {
        private readonly ListBox m_list;

        public SelectComm()
        {
            Text = "Select";
            ClientSize = new Size(360, 400);
            ShowInTaskbar = false;
            MinimizeBox = false;
            MaximizeBox = false;
            StartPosition = FormStartPosition.CenterParent;
            m_list = new ListBox { Dock = DockStyle.Fill, IntegralHeight = false };
            m_list.DoubleClick += (s, e) => { if (m_list.SelectedItem != null) { DialogResult = DialogResult.OK; Close(); } };
            DialogFooter footer = new DialogFooter();
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            footer.Add(ok);
            footer.Add(cancel);
            Controls.Add(m_list);
            Controls.Add(footer);
            DaylightTheme.Apply(this);
            footer.Arrange(new List<Button> { ok, cancel }, this);
        }

        /// <summary>Adds an entry shown under the given name.</summary>
        public void AddItem(string name, T item)
        {
            m_list.Items.Add(new CustomListItem(name, item));
        }

        /// <summary>The objects offered, each shown by its own text; setting replaces the list.</summary>
        public List<T> Items
        {
            get
            {
                List<T> items = new List<T>();
                foreach (CustomListItem item in m_list.Items)
                    items.Add((T)item.Object);
                return items;
            }
            set
            {
                m_list.Items.Clear();
                foreach (T item in value)
                    m_list.Items.Add(new CustomListItem(item.ToString(), item));
            }
        }

        /// <summary>The chosen object, or the default when none is chosen.</summary>
        public T SelectedItem
        {
            get
            {
                CustomListItem item = m_list.SelectedItem as CustomListItem;
                return item == null ? default(T) : (T)item.Object;
            }
        }
    }
}
