/*
 * A small auto-sized form with a question label above a two-column table of labelled inputs and an
 * OK/Cancel footer. Each Add call appends one row, and GetControls hands the input controls back
 * in that order. Callers therefore read answers by position: a TextBox's Text, the text box held
 * in a folder panel's Tag, or the picker control. The caller sets the title and question, adds
 * inputs, shows the dialog, then reads the controls.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.UtilityControls;

namespace Welvoro.Comm.Gui.Forms
{
    /// <summary>
    /// Dialog that asks a question and gathers a few labelled inputs, in the order they were
    /// added; GetControls returns the input controls in that order.
    /// </summary>
    public class SimpleInputDialog : Form
    {
        private readonly Label m_question;
        private readonly TableLayoutPanel m_table;
        private readonly List<Control> m_inputs = new List<Control>();

        public SimpleInputDialog()
        {
            ShowInTaskbar = false;
            MinimizeBox = false;
            MaximizeBox = false;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterParent;
            // The form grows and shrinks to fit its rows; MinimumSize keeps it at least 420 wide,
            // and a height of 0 sets no minimum height.
            AutoSize = true;
            AutoSizeMode = AutoSizeMode.GrowAndShrink;
            MinimumSize = new Size(420, 0);

            // A maximum width of 400 with height 0 makes the auto-sized question wrap onto more
            // lines instead of widening the form.
            m_question = new Label { Dock = DockStyle.Top, AutoSize = true, MaximumSize = new Size(400, 0), Padding = new Padding(12, 12, 12, 6) };
            m_table = new TableLayoutPanel { Dock = DockStyle.Top, AutoSize = true, ColumnCount = 2, Padding = new Padding(12, 0, 12, 12) };
            // Labels take their natural width and the inputs take the rest of the row.
            m_table.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            m_table.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100f));

            DialogFooter footer = new DialogFooter();
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK };
            Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
            footer.Add(ok);
            footer.Add(cancel);

            // Top-docked controls added later are docked first, so the question, added after the
            // table, sits above it.
            Controls.Add(m_table);
            Controls.Add(m_question);
            Controls.Add(footer);
            DaylightTheme.Apply(this);
            footer.Arrange(new List<Button> { ok, cancel }, this);
        }

        public void SetTitleAndQuestion(string title, string question)
        {
            Text = title;
            m_question.Text = question;
        }

        /// <summary>A text box; its Text is the answer.</summary>
        public void AddString(string label, string value)
        {
            addInput(label, new TextBox { Text = value, Width = 260 });
        }

        /// <summary>A text box with a button to browse for a folder; the panel's Tag is the text box.</summary>
        public void AddFolderBrowser(string label, string path)
        {
            FlowLayoutPanel panel = new FlowLayoutPanel { AutoSize = true, WrapContents = false, Margin = new Padding(0) };
            TextBox box = new TextBox { Text = path, Width = 225 };
            Button browse = new Button { Text = "...", Width = 30 };
            browse.Click += (s, e) =>
            {
                // The folder dialog opens at the box's current text.
                using (FolderBrowserDialog dlg = new FolderBrowserDialog { SelectedPath = box.Text })
                {
                    // The box changes only when the folder dialog ends with OK.
                    if (dlg.ShowDialog(this) == DialogResult.OK)
                        box.Text = dlg.SelectedPath;
                }
            };
            panel.Controls.Add(box);
            panel.Controls.Add(browse);
            // GetControls returns the panel, not the box, so the Tag is how callers reach the
            // typed path.
            panel.Tag = box;
            addInput(label, panel);
        }

        /// <summary>An ObjectPickerCtrl offering the application's objects of the given type.</summary>
        public void AddObjectBrowser(string label, Type type, IApplicationComm app)
        {
            addInput(label, new ObjectPickerCtrl { ObjectType = type, AppComm = app, Width = 260 });
        }

        public List<Control> GetControls()
        {
            // Returns a copy, so callers cannot add or remove entries in the dialog's own list.
            return new List<Control>(m_inputs);
        }

        private void addInput(string label, Control input)
        {
            // RowCount++ yields the old count as the new row's index; for example, the first input
            // goes in row 0 and RowCount becomes 1.
            int row = m_table.RowCount++;
            // Each added row is auto-sized to its tallest control.
            m_table.RowStyles.Add(new RowStyle(SizeType.AutoSize));
            m_table.Controls.Add(new Label { Text = label, AutoSize = true, Anchor = AnchorStyles.Left }, 0, row);
            m_table.Controls.Add(input, 1, row);
            m_inputs.Add(input);
        }
    }
}
