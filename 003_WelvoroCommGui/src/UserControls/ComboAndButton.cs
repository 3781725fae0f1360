/*
 * Puts a drop-down list and a button side by side and forwards their click and selection-change
 * events to subscribers, passing on the inner control as sender.
 */
using System;
using System.Collections.Generic;

using Welvoro.Comm.Gui.UtilityControls;

namespace Welvoro.Comm.Gui.UserControls
{
    public partial class ComboAndButton : System.Windows.Forms.UserControl
    {

        public System.Windows.Forms.ComboBox Combo => m_choiceCmb;

        public System.Windows.Forms.Button Button => m_chooseBtn;

        public event ChooseButtonClick OnChooseButtonClick;

        public event SelectedIndexChanged OnSelectedIndexChanged;

        public ComboAndButton()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The width is the absolute width of the button's column, 35 px by default; suspending
        /// layout makes the table lay out once.
        /// </summary>
        public void SetButtonText(String text, Int32 width)
        {
            m_layout.SuspendLayout();
            m_chooseBtn.Text = text;
            m_layout.ColumnStyles[1].Width = width;
            m_layout.ResumeLayout(true);
        }

        /// <summary>
        /// Replaces all items and selects the first one if there is any, which raises
        /// OnSelectedIndexChanged; an empty list leaves no selection.
        /// </summary>
        public void SetComboItems(List<String> items)
        {
            m_choiceCmb.Items.Clear();
            foreach (String item in items)
            {
                m_choiceCmb.Items.Add(item);
            }
            if(m_choiceCmb.Items.Count > 0)
            {
                m_choiceCmb.SelectedIndex = 0;
            }
        }

        private void m_chooseBtn_Click(object sender, EventArgs e)
        {
            if(OnChooseButtonClick != null)
            {
                // The sender is the inner button, not this control.
                OnChooseButtonClick(sender, e);
            }
        }

        private void m_choiceCmb_SelectedIndexChanged(object sender, EventArgs e)
        {
            if(OnSelectedIndexChanged !=null)
            {
                // The sender is the inner combo box.
                OnSelectedIndexChanged(sender, e);
            }
        }
    }
}
