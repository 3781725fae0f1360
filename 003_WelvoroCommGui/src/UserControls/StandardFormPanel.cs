/*
 * A user control that lays out a main content panel, an optional image column on the left, and a
 * row of up to three buttons over an auxiliary checkbox. Setting FormType decides which buttons
 * show and what they say. Clicking the second or third button may set DialogResult from its
 * caption, then hides the panel. Every button click raises OnButtonPressed with the caption, and
 * the checkbox raises OnAuxCheckboxChanged. These events fire only while m_suppressEvents is
 * false.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

using Welvoro.Comm.Gui.Forms;
using System.ComponentModel.Design;

namespace Welvoro.Comm.Gui.UserControls
{
    /// <summary>
    /// If this user control is contained by a user control host, this determines caption
    /// and dialog result values.
    /// </summary>
    public partial class StandardFormPanel : UserControl
    {
        private StandardFormTypes m_formType;
        private Panel m_selectedPanel;
        private Image m_image;
        /// <summary>
        /// While true, the button and checkbox handlers raise no events; InitForm sets it back to
        /// false.
        /// </summary>
        private bool m_suppressEvents = false;

        private Button m_acceptButton = null;

        public bool IsAuxCheckboxChecked { get => m_dontShowAgain.Checked; set {
                if (m_dontShowAgain.Checked == value)
                {

                }
                else 
                {
                // Changing Checked runs m_dontShowAgain_CheckedChanged, so a change made from code
                // also raises OnAuxCheckboxChanged unless events are suppressed.
                m_dontShowAgain.Checked = value;
                }} }

        public string AuxCheckboxLabel { 
            get => m_dontShowAgain.Text;
            set
            {
                m_dontShowAgain.Text = value;
                // An empty or null label hides the checkbox, so giving it text is what makes it
                // appear.
                this.updateCheckboxVisibility();
            }
        }

        // The typical Windows "Accept" button
        public Button AcceptButton
        {
            get
            {
                return m_acceptButton;
            }
            set
            {
                m_acceptButton = value;
            }
        }

        /// <summary>
        /// The second and third button clicks set this to Yes or No; otherwise it keeps whatever a
        /// caller assigned.
        /// </summary>
        public DialogResult DialogResult { get; set; }
     
        public int AuxCheckboxIndexValue
        {
            get
            {
                // Return the index of the accept button
                int index = 0;
                // Walks this control's direct children in order, counting only visible Buttons,
                // and returns the position of AcceptButton among them, or 0 when it is not found.
                for (int ii = 0; ii < Controls.Count; ++ii)
                {
                    if (Controls[ii].Visible == false)
                        continue;

                    Button button = Controls[ii] as Button;
                    if (button == null)
                        continue;

                    if (AcceptButton == Controls[ii])
                        return index;

                    ++index;
                }

                return 0;
            }
            set
            {
                // Uses the same counting as the getter; when value is out of range no button
                // matches and AcceptButton keeps its previous value.
                int index = 0;
                for (int ii = 0; ii < Controls.Count; ++ii)
                {
                    if (Controls[ii].Visible == false)
                        continue;

                    Button button = Controls[ii] as Button;
                    if (button == null)
                        continue;

                    if (index == value)
                    {
                        Button b = (Button)Controls[ii];
                        this.AcceptButton = b;
                    }

                    ++index;
                }
            }
        }

        public Button OKBtn
        {
            // Returns the third button, which the single-button form types caption OK, Done, Close
            // or Cancel.
            get { return this.m_button3; }
        }

        public Button Button1
        {
            get { return this.m_button1; }
        }

        public Button Button2
        {
            get { return this.m_button2; }
        }

        public Button Yes
        {
            get { return this.m_button2; }
        }

        public Button No
        {
            // No, Done, Button3 and CancelBtn all return the third button; its caption depends on
            // FormType.
            get { return this.m_button3; }
        }

        public Button Done
        {
            get { return this.m_button3; }
        }

        public Button Button3
        {
            get { return this.m_button3; }
        }

        public Button CancelBtn
        {
            get { return this.m_button3; }
        }

        public Panel MainPanel
        {
            get { return m_mainPanel; }
        }

        public event StandardFormAuxCheckboxChanged OnAuxCheckboxChanged;
        public event StandardFormButtonPressed OnButtonPressed;

        public StandardFormTypes FormType
        {
            get { return m_formType; }
            set
            {
                // Make button panel visible or invisible
                m_formType = value;
                bool buttonsVisible = (m_formType != StandardFormTypes.None);
                m_buttonTable.Visible = buttonsVisible;

                // None collapses row 1 so the content takes the full height. Coming back, 40 is
                // restored only while the row is still 0, so a different non-zero height set
                // elsewhere is kept.
                if (!buttonsVisible)
                {
                    m_tablePanel.RowStyles[1].Height = 0;
                }
                else if (m_tablePanel.RowStyles[1].Height == 0)
                {
                    m_tablePanel.RowStyles[1].Height = 40;
                }

                // Adjust button visibility and text
                if (m_formType == StandardFormTypes.DoneOnly)
                {
                    m_button3.Text = "Done";
                    m_button3.Visible = true;
                    m_button2.Visible = false;
                    m_button1.Visible = false;
                }
                else if (m_formType == StandardFormTypes.OKOnly)
                {
                    m_button3.Text = "OK";
                    m_button3.Visible = true;
                    m_button2.Visible = false;
                    m_button1.Visible = false;
                }
                else if (m_formType == StandardFormTypes.CloseOnly)
                {
                    m_button3.Text = "Close";
                    m_button3.Visible = true;
                    m_button2.Visible = false;
                    m_button1.Visible = false;
                }
                else if (m_formType == StandardFormTypes.CancelOnly)
                {
                    m_button3.Text = "Cancel";
                    m_button3.Visible = true;
                    m_button2.Visible = false;
                    m_button1.Visible = false;
                }
                else if (m_formType == StandardFormTypes.YesNo)
                {
                    m_button2.Text = "Yes";
                    m_button2.Visible = true;
                    m_button3.Visible = true;
                    m_button3.Text = "No";
                    m_button1.Visible = false;
                }
                else if (m_formType == StandardFormTypes.OkCancel)
                {
                    m_button2.Text = "OK";
                    m_button2.Visible = true;
                    m_button3.Text = "Cancel";
                    m_button3.Visible = true;
                    m_button1.Visible = false;
                }
                else if (m_formType == StandardFormTypes.Button1Button2Cancel)
                {
                    m_button1.Text = "Yes";
                    m_button2.Text = "No";
                    m_button3.Text = "Cancel";
                    m_button1.Visible = true;
                    m_button2.Visible = true;
                    m_button3.Visible = true;
                }
                else if (m_formType == StandardFormTypes.Button1Button2Button3)
                {
                    // Captions are left untouched, so callers set Text on Button1, Button2 and
                    // Button3 themselves.
                    m_button1.Visible = true;
                    m_button2.Visible = true;
                    m_button3.Visible = true;
                }
                else if (m_formType == StandardFormTypes.None)
                {
                    m_button1.Visible = false;
                    m_button2.Visible = false;
                    m_button3.Visible = false;
                }
                else
                {
                    // Any other value shows only the second button, captioned OK.
                    m_button2.Text = "OK";
                    m_button2.Visible = true;
                    m_button3.Text = "Cancel";
                    m_button3.Visible = false;
                    m_button1.Visible = false;
                }
          
            }
        }

        public StandardFormPanel()
          : base()
        {
            // InitializeComponent must run first because every line below uses controls it
            // creates.
            InitializeComponent();
            // The field is assigned directly, not through FormType. The designer layout therefore
            // stays in place, with OK and Cancel visible and Button1 hidden, until FormType is
            // set.
            m_formType = StandardFormTypes.None;

            m_selectedPanel = m_mainPanel;
            m_mainPanel.Dock = DockStyle.Fill;

            // The image column starts at zero width; only SetImage widens it.
            m_tablePanel.ColumnStyles[0].Width = 0;

            // Blanking the designer caption hides the checkbox until AuxCheckboxLabel is given
            // text.
            m_dontShowAgain.Text = "";

            updateCheckboxVisibility();
        }

        public void SetImage(Image img)
        {
            m_image = img;
            m_imageLbl.Image = m_image;
            m_imageLbl.Dock = DockStyle.Fill;
            // The column is the image width plus 4, e.g. 36 for a 32-pixel image; a null image
            // collapses it to 0.
            int width = img != null ? img.Width + 4 : 0;
            m_tablePanel.ColumnStyles[0].Width = width;
        }

        private void updateCheckboxVisibility()
        {
            bool visible = !String.IsNullOrEmpty(m_dontShowAgain.Text);
            m_dontShowAgain.Visible = visible;
        }

        private void m_okBtn_Click(object sender, EventArgs e)
        {
            // DialogResult becomes Yes only when the caption is exactly "Yes", as under YesNo; any
            // other caption leaves it unchanged.
            if (this.m_button2.Text == "Yes")
                this.DialogResult = System.Windows.Forms.DialogResult.Yes;

            // The panel is hidden before OnButtonPressed runs. Subscribers receive the caption
            // text, so they tell buttons apart by their current label.
            Hide();
            if (!m_suppressEvents && OnButtonPressed != null)
            {
                OnButtonPressed(m_button2.Text);
            }
        }

        private void m_cancelBtn_Click(object sender, EventArgs e)
        {
            // Mirrors the second-button handler: the caption "No" yields DialogResult.No, then the
            // panel hides and reports its caption.
            if (this.m_button3.Text == "No")
                this.DialogResult = System.Windows.Forms.DialogResult.No;

            this.Hide();
            if (!m_suppressEvents && OnButtonPressed != null)
            {
                OnButtonPressed(m_button3.Text);
            }
        }

        private void StandardForm_Shown(object sender, EventArgs e)
        {
        }

        private void StandardForm_Load(object sender, EventArgs e)
        {
        }

        public virtual void InitForm()
        {
            m_suppressEvents = false;
        }

        virtual public void LayoutCompleted()
        {
            // Resumes layout on the table and on the panel itself without an immediate pass, then
            // forces one pass on each.
            m_tablePanel.ResumeLayout(false);
            m_tablePanel.PerformLayout();

            ResumeLayout(false);
            PerformLayout();
        }

        private void m_button1Btn_Click(object sender, EventArgs e)
        {
            // Unlike the other two buttons, the first neither hides the panel nor sets
            // DialogResult; it only reports its caption.
            if (!m_suppressEvents && OnButtonPressed != null)
            {
                OnButtonPressed(m_button1.Text);
            }
        }

        private void m_dontShowAgain_CheckedChanged(object sender, EventArgs e)
        {
            if (!m_suppressEvents && OnAuxCheckboxChanged != null)
            {
                OnAuxCheckboxChanged();
            }
        }
    }
}
