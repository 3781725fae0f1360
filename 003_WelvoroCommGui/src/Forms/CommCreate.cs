using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.UtilityControls;

namespace Welvoro.Comm.Gui.Forms
{
    /// <summary>
    /// Dialog that creates a new object: the user picks one of the known concrete types
    /// deriving from T and gives the name; after OK, IsAccepted is set and GetComm builds it.
    /// </summary>
    public class CommCreate<T> : Form where T : ICommBase
    {
        private readonly ComboBox m_types;
        private readonly TextBox m_name;

        public CommCreate()
        {
            Text = "Create";
            ShowInTaskbar = false;
            MinimizeBox = false;
            MaximizeBox = false;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(420, 140);

            TableLayoutPanel table = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, Padding = new Padding(12) };
            table.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            table.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100f));
            m_types = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Dock = DockStyle.Fill, Sorted = true };
            m_name = new TextBox { Dock = DockStyle.Fill };
            table.Controls.Add(new Label { Text = "Type:", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 0);
            table.Controls.Add(m_types, 1, 0);
            table.Controls.Add(new Label { Text = "Name:", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 1);
            table.Controls.Add(m_name, 1, 1);

            foreach (List<Type> types in CommFactory.GetAllAvailableCommTypes<T>().Values)
            {
                foreach (Type type in types)
                    m_types.Items.Add(new CustomListItem(type.Name, type));
            }
            if (m_types.Items.Count > 0)
                m_types.SelectedIndex = 0;

            DialogFooter footer = new DialogFooter();
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            ok.Click += (s, e) => IsAccepted = m_types.SelectedItem != null && m_name.Text.Trim().Length > 0;
            footer.Add(ok);
            footer.Add(cancel);
            Controls.Add(table);
            Controls.Add(footer);
            DaylightTheme.Apply(this);
            footer.Arrange(new List<Button> { ok, cancel }, this);
        }

        /// <summary>True once the user accepted a type and a name.</summary>
        public bool IsAccepted { get; private set; }

        /// <summary>A new object of the chosen type carrying the given name, or null.</summary>
        public ICommBase GetComm()
        {
            CustomListItem item = m_types.SelectedItem as CustomListItem;
            if (!IsAccepted || item == null)
                return null;
            ICommBase comm = CommFactory.GetComm(((Type)item.Object).FullName);
            if (comm != null)
                comm.Name = m_name.Text.Trim();
            return comm;
        }
    }
}
