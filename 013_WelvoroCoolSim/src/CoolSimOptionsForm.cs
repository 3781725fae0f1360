/*
 * Shows three record limits from CoolSimConfiguration.Default in text boxes on load. The save
 * button parses each box back into its setting, persists the configuration and closes the form.
 * The other button closes the form without writing anything.
 */
using System;
using System.Windows.Forms;

namespace Welvoro.CoolSim
{
    public partial class CoolSimOptionsForm : Form
    {
        public CoolSimOptionsForm()
        {
            InitializeComponent();
        }

        private void button1_Click(object sender, EventArgs e)
        {
            // Each box is parsed in its own try, so text such as "abc" leaves only that limit at
            // its old value while the other two are still set.
            try
            {
                int value = int.Parse(tbMaxSCRecords.Text);
                CoolSimConfiguration.Default.MaxSuperCriticalRecords = value;
            }
            catch
            {
            }
            try
            {
                int value = int.Parse(tbMaxPropRecords.Text);
                CoolSimConfiguration.Default.MaxPropertyResultRecords = value;
            }
            catch
            {
            }
            try
            {
                int value = int.Parse(tbMaxGenPropRecords.Text);
                CoolSimConfiguration.Default.MaxGeneralPropertyResultRecords = value;
            }
            catch
            {
            }
            try
            {
                // The confirmation appears only if SaveConfiguration returns without throwing; a
                // thrown error shows no message.
                CoolSimConfiguration.Default.SaveConfiguration();
                MessageBox.Show("Settings saved", "Saved", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
            catch
            {
            }
            // The form closes whether or not the save succeeded.
            Close();
        }

        #region
        private void CoolSimOptionsForm_Load(object sender, EventArgs e)
        {
            tbMaxGenPropRecords.Text = CoolSimConfiguration.Default.MaxGeneralPropertyResultRecords.ToString();
            tbMaxPropRecords.Text = CoolSimConfiguration.Default.MaxPropertyResultRecords.ToString();
            tbMaxSCRecords.Text = CoolSimConfiguration.Default.MaxSuperCriticalRecords.ToString();
        }
        #endregion

        private void button2_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}
