using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSim.Forms.Views;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Forms
{
    /// <summary>
    /// Pairs the capacity coefficients table model of the selected chiller with the coefficients table view.
    /// </summary>
    public class ChillerCoefficientTableEditor
    {
        public ChillerCoeffiecientsTableModel Model { set; get; }

        public CoefficientsTableView View { set; get; }

        public ChillerCoefficientTableEditor(ICommContext context)
        {
            this.Model = new ChillerCoeffiecientsTableModel(context);
            this.View = new CoefficientsTableView(context);
            this.View.Text = "Chiller Capacity Temperature Adjustment";
            new Controller(Model, View).AttachEvents();
        }

        public void Load()
        {
            this.Model.Load();
        }
    }
}
