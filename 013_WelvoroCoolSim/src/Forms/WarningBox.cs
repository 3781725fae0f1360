/*
 * Warning dialog telling the user that some objects are hidden. Go Back only closes it. Proceed
 * creates a new CoolSimApplication named with the configured application name, takes its session's
 * current context and loads a JobUpload for that context.
 */
namespace Welvoro.CoolSim.Forms
{
    using System;
    using System.Windows.Forms;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Containers;
    using Welvoro.CoolSim.Forms.Models;
    using Welvoro.CoolSim.Forms.Views;
    using Welvoro.CoolSim.Forms;

    public partial class WarningBox : Form
    {
        public WarningBox()
        {
            InitializeComponent();
        }       

        private void buttonGoBack_Click(object sender, EventArgs e)
        {
            this.Close();             
        }

        /// <summary>
        /// The warning box stays open after Proceed; only Go Back closes it.
        /// </summary>
        private void buttonProceed_Click(object sender, EventArgs e)
        {
            Welvoro.CoolSim.Extensions.JobUploadingManager.JobData jobdata = new Welvoro.CoolSim.Extensions.JobUploadingManager.JobData();
            ICommContext context = new CoolSimApplication() { Name = CoolSim.Singletons.CoolSimConstants.Instance.ApplicationName.Value }.Session.CurrentContext; 
            new JobUpload(context).Load();
        }
    }
}
