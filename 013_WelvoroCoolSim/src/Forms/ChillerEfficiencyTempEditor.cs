using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSim.Forms.Views;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Forms
{
    /// <summary>
    /// Pairs the efficiency temperature coefficients table model of the selected chiller with the coefficients table view.
    /// </summary>
    public class ChillerEfficiencyTempEditor
    {
        public ChillerEfficiencyTempTableModel Model { set; get; }

        public CoefficientsTableView View { set; get; }

        public ChillerEfficiencyTempEditor(ICommContext context)
        {
            this.Model = new ChillerEfficiencyTempTableModel(context);
            this.View = new CoefficientsTableView(context);
            this.View.Text = "Chiller Efficiency Temperature Adjustment";
            new Controller(Model, View).AttachEvents();
        }

        public void Load()
        {
            this.Model.Load();
        }
    }
}
