/*
 * Hosts a caption, a tab strip and Apply and Reset buttons. Callers add pages with AddTab and
 * subscribe to OnApplyEditor and OnResetEditor to act when those buttons are clicked. The caption
 * is rebuilt from LabelFormat and Label whenever either one changes.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.UserControls {
    /// <summary>
    /// Base communication editor class
    /// </summary>
    public partial class CommEditor : UserControl {
        private string m_name;
        private string m_nameFormat;

        public TabControl Tabs {
            get { return m_tabs; }
        }

        /// <summary>
        /// Get & Set the Label being associated with this editor
        /// </summary>
        public string Label {
            get { return m_name; }
            set { 
                m_name = value;
                RefreshLabel();
            }
        }
        /// <summary>
        /// Set & Get the label format.
        /// </summary>
        public string LabelFormat {
            get { return m_nameFormat; }
            set { 
                m_nameFormat = value;
                RefreshLabel();
            }
        }

        public event ApplyEditor OnApplyEditor;
        public event ResetEditor OnResetEditor;

        /// <summary>
        /// Constructor
        /// </summary>
        public CommEditor() {
            // Defaults are set before InitializeComponent. RefreshLabel runs after it, because the
            // caption label only exists once that call has run. With these defaults the caption
            // reads "Edit: Object 1".
            m_nameFormat = "Edit: {0}";
            m_name = "Object 1";
            // Call to initialize the designer code for the editor.
            InitializeComponent();
            RefreshLabel();
        }

        /// <summary>
        /// Returns a new, empty list on each call.
        /// </summary>
        public List<Control> TakeButtons() {
            return new List<Control>();
        }

        public void RefreshLabel() {
            // LabelFormat is used as a String.Format pattern, with Label filling its {0}
            // placeholder.
            m_commLabel.Text = String.Format(m_nameFormat, m_name);
        }

        /// <summary>
        /// The tab's Name gets a "Tab: " prefix while its visible text is the bare name. Each new
        /// page is added after the existing ones.
        /// </summary>
        public TabPage AddTab(string name) {
            TabPage page = new TabPage();
            page.Name = "Tab: " + name;
            page.Padding = new System.Windows.Forms.Padding(3);
            page.Text = name;
            page.UseVisualStyleBackColor = true;
            Tabs.Controls.Add(page);

            return page;
        }

        private void m_applyBtn_Click(object sender, EventArgs e) {
            if(OnApplyEditor != null) {
                OnApplyEditor();
            }
        }

        private void m_resetBtn_Click(object sender, EventArgs e) {
            if(OnResetEditor != null) {
                OnResetEditor();
            }
        }
  

    }
}
