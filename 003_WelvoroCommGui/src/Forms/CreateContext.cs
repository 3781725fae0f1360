using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Gui.UtilityControls;

namespace Welvoro.Comm.Gui.Forms
{
    /// <summary>
    /// Dialog for a new context entry: a name and either a plain value or an object, given by
    /// its path in the current application.
    /// </summary>
    public class CreateContext : Form
    {
        private readonly TextBox m_name;
        private readonly TextBox m_value;
        private readonly RadioButton m_isValue;
        private readonly RadioButton m_isObject;

        public CreateContext()
        {
            Text = "Add Context Entry";
            ShowInTaskbar = false;
            MinimizeBox = false;
            MaximizeBox = false;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(420, 170);

            TableLayoutPanel table = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, Padding = new Padding(12) };
            table.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            table.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100f));
            m_name = new TextBox { Dock = DockStyle.Fill };
            m_value = new TextBox { Dock = DockStyle.Fill };
            m_isValue = new RadioButton { Text = "Value", AutoSize = true, Checked = true };
            m_isObject = new RadioButton { Text = "Object (path)", AutoSize = true };
            FlowLayoutPanel kinds = new FlowLayoutPanel { AutoSize = true, Margin = new Padding(0) };
            kinds.Controls.Add(m_isValue);
            kinds.Controls.Add(m_isObject);
            table.Controls.Add(new Label { Text = "Name:", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 0);
            table.Controls.Add(m_name, 1, 0);
            table.Controls.Add(new Label { Text = "Kind:", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 1);
            table.Controls.Add(kinds, 1, 1);
            table.Controls.Add(new Label { Text = "Value:", AutoSize = true, Anchor = AnchorStyles.Left }, 0, 2);
            table.Controls.Add(m_value, 1, 2);

            DialogFooter footer = new DialogFooter();
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            footer.Add(ok);
            footer.Add(cancel);
            Controls.Add(table);
            Controls.Add(footer);
            DaylightTheme.Apply(this);
            footer.Arrange(new List<Button> { ok, cancel }, this);
        }

        public string GetName()
        {
            return m_name.Text.Trim();
        }

        /// <summary>True when the entry names an object rather than a value.</summary>
        public bool IsObject()
        {
            return m_isObject.Checked;
        }

        public object GetValue()
        {
            return m_value.Text;
        }

        /// <summary>The object at the given path in the current application, or null.</summary>
        public ICommBase GetObject()
        {
            var app = ApplicationManager.Instance.CurrentApplication;
            return PathComm.FindObject(m_value.Text.Trim(), app.Session.CurrentContext);
        }
    }
}
