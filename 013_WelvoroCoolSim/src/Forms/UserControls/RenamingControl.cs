/*
 * Keeps the last accepted name in m_committed and compares each edit against it. The Text setter
 * loads a name without raising OnValueChanged. Enter and leaving the box both go through commit,
 * which trims the text and does nothing when it matches the committed name. It refuses an empty
 * name by restoring the committed one; otherwise it stores, shows and announces the trimmed name.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Forms.UserControls
{
    /// <summary>
    /// A "Name" label and a text box. Text is the name shown; OnValueChanged is raised with the new
    /// name when the user ends an edit (Enter, or leaving the box) that changed it. An empty name
    /// is refused and the previous one shown again.
    /// </summary>
    public class RenamingControl : UserControl
    {
        public delegate void ValueChangedHandler(string changedValue);

        public event ValueChangedHandler OnValueChanged;

        private Label nameLabel;
        private TextBox nameTextBox;
        /// <summary>
        /// The name last loaded through Text or accepted by commit; a null given to Text is kept as
        /// an empty string.
        /// </summary>
        private string m_committed = "";

        public RenamingControl()
        {
            nameLabel = new Label() { AutoSize = true, Location = new Point(0, 3), Text = "Name" };
            nameTextBox = new TextBox() { Location = new Point(60, 0), Anchor = AnchorStyles.Left | AnchorStyles.Right | AnchorStyles.Top };
            // Sizes the box to sit beside the 60-pixel label area; OnSizeChanged keeps it that way
            // as the control is resized.
            nameTextBox.Width = Width - 60;
            nameTextBox.KeyDown += new KeyEventHandler(nameTextBox_KeyDown);
            nameTextBox.Leave += new EventHandler(nameTextBox_Leave);
            Controls.Add(nameLabel);
            Controls.Add(nameTextBox);
        }

        [Browsable(true), EditorBrowsable(EditorBrowsableState.Always)]
        public override string Text
        {
            get { return nameTextBox.Text; }
            set
            {
                m_committed = value ?? "";
                nameTextBox.Text = m_committed;
            }
        }

        protected override void OnSizeChanged(EventArgs e)
        {
            base.OnSizeChanged(e);
            if (nameTextBox != null)
            {
                // Keeps the box 60 pixels short of the control and at least 20 wide; for example,
                // a control 200 wide gives a box 140 wide and one 70 wide gives 20.
                nameTextBox.Width = Math.Max(20, Width - 60);
            }
        }

        private void nameTextBox_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Enter)
            {
                commit();
                // Marks the key as handled so Enter is not processed further by the text box after
                // the commit.
                e.SuppressKeyPress = true;
            }
        }

        private void nameTextBox_Leave(object sender, EventArgs e)
        {
            commit();
        }

        private void commit()
        {
            string name = nameTextBox.Text.Trim();
            // The comparison uses the trimmed text, so an edit that only adds spaces around the
            // same name raises no event and leaves those spaces in the box.
            if (name == m_committed)
            {
                return;
            }
            if (name.Length == 0)
            {
                MessageBox.Show(FindForm(), "A name can not be empty.", "Name", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                // Puts the committed name back so the box does not keep an empty name after the
                // warning.
                nameTextBox.Text = m_committed;
                return;
            }
            m_committed = name;
            // Writes the trimmed name back so the box shows exactly the name OnValueChanged
            // reports.
            nameTextBox.Text = name;
            if (OnValueChanged != null)
            {
                OnValueChanged(name);
            }
        }
    }
}
