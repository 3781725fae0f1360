/*
 * Shows named scripts in a drop-down and edits the selected one in a multiline text box, keeping a
 * list of name/text pairs in step with the edits. Choosing another entry or leaving the box writes
 * the box's text into the current pair and raises OnEditScriptsTextChanged. Assigning Texts
 * reloads the drop-down with the handler detached, and m_curIndex ties the box to one pair.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using System.Drawing;

namespace Welvoro.Comm.Gui.UserControls
{
    public partial class EditScriptsCtrl : UserControl
    {
        /// <summary>
        /// Each pair's First is the name shown in the drop-down and Second is the script text;
        /// edits replace a pair rather than change it.
        /// </summary>
        private List<CBPair<string, string>> m_texts;
        /// <summary>
        /// Index into m_texts of the entry the box is showing, or -1 when none is loaded.
        /// </summary>
        private int m_curIndex = -1;

        #region Properties

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public List<CBPair<string, string>> Texts
        {
            set
            {
                m_texts = value;
                int oldCurIndex = m_curIndex;
                // Detached so that Items.Clear and setting SelectedIndex don't run the handler,
                // which would copy the box's text into the newly assigned list at the old index.
                m_editScriptsCmb.SelectedIndexChanged -= new EventHandler(m_editScriptsCmb_SelectedIndexChanged);
                m_editScriptsCmb.Items.Clear();
                foreach (CBPair<string, string> pair in m_texts)
                {
                    m_editScriptsCmb.Items.Add(pair.First);
                }
                // Keeps the previous selection when it still fits; otherwise selects the last
                // entry, which leaves m_curIndex at -1 when the list is empty.
                if (oldCurIndex >= 0 && oldCurIndex < m_editScriptsCmb.Items.Count)
                    m_editScriptsCmb.SelectedIndex = oldCurIndex;
                else
                {
                    m_curIndex = m_editScriptsCmb.Items.Count - 1;
                    m_editScriptsCmb.SelectedIndex = m_curIndex;
                }

                // With three entries and m_curIndex at 2 the box turns light yellow, and at 0 it
                // stays white; an empty list also gives yellow, since -1 equals Count - 1.
                if (m_curIndex == m_editScriptsCmb.Items.Count - 1)
                    m_editingScript.BackColor = Color.LightYellow;
                else
                    m_editingScript.BackColor = Color.White;

                // m_curIndex is -1 here only for an empty list; with a kept selection it was never
                // changed by the detached handler.
                m_editingScript.Text = m_curIndex >= 0 ? m_texts[m_curIndex].Second : string.Empty;
                m_editScriptsCmb.SelectedIndexChanged += new EventHandler(m_editScriptsCmb_SelectedIndexChanged);

            }
            get
            {
                return m_texts;
            }
        }
        #endregion

        public event EditScriptsTextChanged OnEditScriptsTextChanged;

        public EditScriptsCtrl()
        {
            InitializeComponent();
            // Starting with an empty list lets the getter return a list before Texts is ever set.
            m_texts = new List<CBPair<string, string>>();
            this.HScroll = false;
            this.VScroll = false;
            this.AutoScrollMargin = new Size(0, 0);
            this.AutoScrollMinSize = new Size(0, 0);
        }

        private void m_editScriptsCmb_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Writes back only when the text differs, so switching entries without editing raises
            // no event; this must run before m_curIndex moves to the new entry.
            if (m_curIndex >= 0 && m_editingScript.Text != m_texts[m_curIndex].Second)
            {
                m_texts[m_curIndex] = new CBPair<string, string>(m_texts[m_curIndex].First, m_editingScript.Text);
                if (OnEditScriptsTextChanged != null)
                    OnEditScriptsTextChanged();
            }
            m_curIndex = m_editScriptsCmb.SelectedIndex;
            m_editingScript.Text = m_texts[m_curIndex].Second;
            if (m_curIndex == m_editScriptsCmb.Items.Count - 1)
                m_editingScript.BackColor = Color.LightYellow;
            else
                m_editingScript.BackColor = Color.White;
        }

        /// <summary>
        /// Unlike the selection handler, this stores the text and raises the event on every leave,
        /// whether or not the text changed.
        /// </summary>
        private void m_editingScript_Leave(object sender, EventArgs e)
        {
            if (m_curIndex >= 0)
            {
                m_texts[m_curIndex] = new CBPair<string, string>(m_texts[m_curIndex].First, m_editingScript.Text);
                if (OnEditScriptsTextChanged != null)
                    OnEditScriptsTextChanged();
            }
        }
    }
}
