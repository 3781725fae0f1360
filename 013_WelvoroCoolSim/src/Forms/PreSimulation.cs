/*
 * Creates the pre-simulation report model and view, connected by a Controller whose events are
 * attached on construction. Load is a later, separate call that only forwards to the model. There
 * is no dialog registration or close handling here.
 */
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSim.Forms.Views;
using Welvoro.CoolSim;

namespace Welvoro.CoolSim.Forms
{
    public class PreSimulation
    {
        #region Properties        
        public PreSimulationReportModel Model { get; set; }

        public PreSimulationReportView View { get; set; }
        #endregion Properties

        #region Constructors
        public PreSimulation(ICommContext context)
        {
            this.Model = new PreSimulationReportModel(context);
            this.View = new PreSimulationReportView(context);
            var controller = new Controller(this.Model, this.View);
            controller.AttachEvents();
        }
        #endregion Constructors

        #region Methods
        public void Load()
        {
            this.Model.Load();
        }
        #endregion Methods
    }

}
