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
    /// The preferences window: the group tree and page of a PreferencesCtrl above OK, Cancel and
    /// Apply. Choosing a group asks for its page by path; OK and Apply ask for the values to be
    /// applied, and OK and Cancel close the window.
    /// </summary>
    public class PreferencesDialog : Form
    {
        private readonly PreferencesCtrl m_prefCtrl;
        private readonly DialogFooter m_footer;

        public event SelectedPreferenceGroup OnSelectedPreferenceGroup;
        public event ApplyPreferences OnApplyPreferences;

        public PreferencesDialog()
        {
            Text = "Preferences";
            ShowInTaskbar = false;
            MinimizeBox = false;
            MaximizeBox = false;
            StartPosition = FormStartPosition.Manual;
            ClientSize = new Size(720, 520);

            m_prefCtrl = new PreferencesCtrl { Dock = DockStyle.Fill };
            m_prefCtrl.OnAfterSelect += prefCtrl_OnAfterSelect;

            m_footer = new DialogFooter();
            Button ok = new Button { Text = "OK" };
            Button cancel = new Button { Text = "Cancel" };
            Button apply = new Button { Text = "&Apply" };
            ok.Click += (s, e) => { OnApplyPreferences?.Invoke(); Close(); };
            cancel.Click += (s, e) => Close();
            apply.Click += (s, e) => OnApplyPreferences?.Invoke();
            m_footer.Add(ok);
            m_footer.Add(apply);
            m_footer.Add(cancel);

            Controls.Add(m_prefCtrl);
            Controls.Add(m_footer);
            DaylightTheme.Apply(this);
            m_footer.Arrange(new List<Button> { ok, apply, cancel }, this);
        }

        /// <summary>Builds the group tree from (page, "a/b/c" path) pairs.</summary>
        public void InitializeTree(List<CBPair<ICommBase, string>> paths)
        {
            m_prefCtrl.InitializeTree(paths);
        }

        /// <summary>Shows the page of the selected group.</summary>
        public void ResetMainPanel(Control child)
        {
            m_prefCtrl.ResetMainPanel(child);
        }

        public void LayoutPage()
        {
            m_prefCtrl.LayoutPage();
        }

        private void prefCtrl_OnAfterSelect(object sender, TreeViewEventArgs e)
        {
            if (e.Node != null && e.Node.Tag is CBPair<ICommBase, string>)
                OnSelectedPreferenceGroup?.Invoke(((CBPair<ICommBase, string>)e.Node.Tag).Second);
        }
    }
}
