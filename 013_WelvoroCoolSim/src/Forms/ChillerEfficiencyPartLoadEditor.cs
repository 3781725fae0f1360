using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSim.Forms.Views;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Forms
{
    /// <summary>
    /// Pairs the efficiency part load coefficients table model of the selected chiller with the coefficients table view.
    /// </summary>
    public class ChillerEfficiencyPartLoadEditor
    {
        public ChillerEfficiencyPartLoadTableModel Model { set; get; }

        public CoefficientsTableView View { set; get; }

        public ChillerEfficiencyPartLoadEditor(ICommContext context)
        {
            this.Model = new ChillerEfficiencyPartLoadTableModel(context);
            this.View = new CoefficientsTableView(context);
            this.View.Text = "Chiller Efficiency Part Load Adjustment";
            new Controller(Model, View).AttachEvents();
        }

        public void Load()
        {
            this.Model.Load();
        }
    }
}
