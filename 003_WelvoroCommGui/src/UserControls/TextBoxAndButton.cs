/*
 * Wraps a text box and a button in a two-column layout, exposes both controls, and re-raises the
 * button's Click as OnChooseButtonClick with the original sender and arguments.
 */
using System;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UserControls
{
    public partial class TextBoxAndButton : UserControl
    {
        public TextBox TextBoxCtrl { get { return m_textbox; } }
        public Button ButtonCtrl { get { return m_chooseBtn; } }

        public event ChooseButtonClick OnChooseButtonClick;

        public TextBoxAndButton()
          : base()
        {
            this.InitializeComponent();
        }

        public void SetButtonText(string text, int width)
        {
            // Suspending layout applies the new caption and the button column's absolute width, 35
            // by default, in one pass.
            this.m_layout.SuspendLayout();
            this.m_chooseBtn.Text = text;
            this.m_layout.ColumnStyles[1].Width = width;
            this.m_layout.ResumeLayout(true);
        }

        private void m_chooseBtn_Click(object sender, EventArgs e)
        {
            if (OnChooseButtonClick != null)
            {
                OnChooseButtonClick(sender, e);
            }
        }
	}
}
