/*
 * Shows up to three linked drop-down lists over a three-level option tree: top-level names, each
 * with second-level names, each with a list of third-level strings. Assigning SetOptions fills the
 * first list and selects its first entry. Picking an entry refills the lists below it through
 * updateChoices. Past the first level, that refill runs through the SelectedIndexChanged handlers,
 * so it only happens while SetListening(true) is in effect. The two events tell the host about
 * selection changes and the Go button, and CurrentChoice reads back the joined selection.
 */
using Welvoro.Comm.Base;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.UserControls {
    public partial class ComboDrillDown : UserControl {
       

        /// <summary>
        /// Order matters here: initializeCombos must fill and select the first list before
        /// updateChoices(0) reads its SelectedIndex. The value must not be null, as both calls read
        /// its Count.
        /// </summary>
        public List<CBPair<String, List<CBPair<String, List<String>>>>> SetOptions {
            get { return m_options; }
            set { 
                m_options = value;
                initializeCombos();
                updateChoices(0);
            }
        }

        /// <summary>
        /// Builds the path from the top level down and stops at the first list with no selection.
        /// For "A" and "B" picked and nothing in the third list, ["A", "B"] goes to JoinByComma.
        /// Before options are loaded, the list is empty.
        /// </summary>
        public string CurrentChoice {
            get {
                List<string> strList = new List<string>();
                if(m_initialized == true) {
                    strList.Add((String)m_drill1Cmb.SelectedItem);
                    if(m_drill2Cmb.SelectedIndex >= 0) {
                        strList.Add((String)m_drill2Cmb.SelectedItem);
                        if(m_drill3Cmb.SelectedIndex >= 0) {
                            strList.Add((String)m_drill3Cmb.SelectedItem);
                        }
                    }
                }
                return StringUtilities.JoinByComma(strList);
            }
            // Assigned values are ignored.
            set {
            }
        }

        private List<CBPair<String, List<CBPair<String, List<String>>>>> m_options;
        private bool m_initialized;
        private bool m_isListening;

        public ComboDrillDown() {
            InitializeComponent();
            m_refresh.Anchor = AnchorStyles.Left;
            m_initialized = false;
            this.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right | AnchorStyles.Bottom;

        }

        /// <summary>
        /// Each call with true adds one more subscription per list, and each call with false
        /// removes one, so repeated true calls make the handlers run more than once per change.
        /// </summary>
        public void SetListening(bool isListening) {
            if(isListening == true) {
                m_drill1Cmb.SelectedIndexChanged += new EventHandler(m_drill1Cmb_SelectedIndexChanged);
                m_drill2Cmb.SelectedIndexChanged += new EventHandler(m_drill2Cmb_SelectedIndexChanged);
                m_drill3Cmb.SelectedIndexChanged += new EventHandler(m_drill3Cmb_SelectedIndexChanged);
                m_isListening = true;
            } else {
                m_isListening = false;
                m_drill1Cmb.SelectedIndexChanged -= new EventHandler(m_drill1Cmb_SelectedIndexChanged);
                m_drill2Cmb.SelectedIndexChanged -= new EventHandler(m_drill2Cmb_SelectedIndexChanged);
                m_drill3Cmb.SelectedIndexChanged -= new EventHandler(m_drill3Cmb_SelectedIndexChanged);
            }
        }


        public bool GetIsListening() {
            return m_isListening;
        }

        public event RefreshPressed OnRefreshPressed;

        public event ComboSelectionChanged OnComboSelectionChanged;

        /// <summary>
        /// Clears and hides all three lists. If there are options, it fills the first list with the
        /// top-level names and selects index 0. While listening, that selection already runs the
        /// first list's handler before SetOptions calls updateChoices(0) again. An empty list
        /// returns early and leaves m_initialized as it was.
        /// </summary>
        private void initializeCombos() {
            m_drill1Cmb.Items.Clear();
            m_drill2Cmb.Items.Clear();
            m_drill3Cmb.Items.Clear();
            m_drill1Cmb.Hide();
            m_drill2Cmb.Hide();
            m_drill3Cmb.Hide();
            if(m_options.Count <= 0) {
                return;
            }
            foreach(CBPair<String, List<CBPair<String, List<String>>>> cb1 in m_options) {
                m_drill1Cmb.Items.Add(cb1.First);
                
            }
            m_drill1Cmb.SelectedIndex = 0;
            m_initialized = true;
        }


        /// <summary>
        /// A null or empty label blanks its caption and hides the matching list. A later
        /// updateChoices(1) can still show the third list and its caption again.
        /// </summary>
        public void SetLabels(string lb1, string lb2, string lb3) {
            m_label1.Text = String.IsNullOrEmpty(lb1) ? "" : lb1;
            m_label2.Text = String.IsNullOrEmpty(lb2) ? "" : lb2;
            m_label3.Text = String.IsNullOrEmpty(lb3) ? "" : lb3;
            m_drill1Cmb.Visible = (String.IsNullOrEmpty(lb1) == false);
            m_drill2Cmb.Visible = (String.IsNullOrEmpty(lb2) == false);
            m_drill3Cmb.Visible = (String.IsNullOrEmpty(lb3) == false);
        }
 
        /// <summary>
        /// fromIndex 0 rebuilds the second list from the chosen top-level entry and empties the
        /// third. fromIndex 1 rebuilds the third list from the chosen second-level entry. Only the
        /// second list's handler moves on from 0 to 1, so without listening the third list stays
        /// empty.
        /// </summary>
        private void updateChoices(int fromIndex) {
            if(m_options.Count == 0) {
                return;
            }
            int drill1pos = m_drill1Cmb.SelectedIndex;
            switch(fromIndex) {
                case 0:
                    // Clear out drill2
                    m_drill2Cmb.Items.Clear();
                    m_drill3Cmb.Items.Clear();
                    // Populate drill2, and select the first one by default.
                    foreach(CBPair<String, List<String>> cb2 in m_options[drill1pos].Second) {
                        m_drill2Cmb.Items.Add(cb2.First);
                    }
                    if(m_drill2Cmb.Items.Count > 0) {
                        m_drill2Cmb.SelectedIndex = 0;
                    }
                    break;
                case 1:
                    // Get new drill2 index
                    int drill2pos = m_drill2Cmb.SelectedIndex;
                    // Clear out drill3
                    m_drill3Cmb.Items.Clear();
                    // Populate drill3, make sure things are LaidOut nicely!
                    foreach(string cb3 in m_options[drill1pos].Second[drill2pos].Second) {
                        m_drill3Cmb.Items.Add(cb3);
                    }
                    // An empty third level hides both the list and its caption. Otherwise the
                    // first item is selected, so CurrentChoice includes it.
                    if(m_options[drill1pos].Second[drill2pos].Second.Count == 0) {
                        m_drill3Cmb.Visible = false;
                        m_label3.Visible = false;
                    } else {
                        m_drill3Cmb.Visible = true;
                        m_label3.Visible = true;
                        m_drill3Cmb.SelectedIndex = 0;
                    }
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// The lower lists are rebuilt before the host is told. Their own selection changes can
        /// raise the event as well, so one pick may notify more than once.
        /// </summary>
        private void m_drill1Cmb_SelectedIndexChanged(object sender, EventArgs e) {
            updateChoices(0);
            if(OnComboSelectionChanged != null) {
                OnComboSelectionChanged();
            }
        }

        private void m_drill2Cmb_SelectedIndexChanged(object sender, EventArgs e) {
            updateChoices(1);
            if(OnComboSelectionChanged != null) {
                OnComboSelectionChanged();
            }
        }

        private void m_drill3Cmb_SelectedIndexChanged(object sender, EventArgs e) {
            if(OnComboSelectionChanged != null) {
                OnComboSelectionChanged();
            }
        }

        private void m_refresh_Click(object sender, EventArgs e) {
            if(OnRefreshPressed != null) {
                OnRefreshPressed();
            }
        }

    }
}
