/*
 * Pairs a pump part-load coefficients table model with its view for one context. The constructor
 * builds both and has a Controller attach events between them. Load only forwards to the model's
 * Load once that wiring is in place.
 */
using System.Windows.Forms;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSim.Forms.Views;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Forms
{
    public class PumpPartLoadCoefficientsEditor
    {
        public PumpPartLoadCoefficientsTableModel Model
        {
            set;
            get;
        }

        public PumpPartLoadCoefficientsTableView View
        {
            set;
            get;
        }

        public PumpPartLoadCoefficientsEditor(ICommContext context)
        {
            this.Model = new PumpPartLoadCoefficientsTableModel(context);
            this.View = new PumpPartLoadCoefficientsTableView(context);
            new Controller(Model, View).AttachEvents();
        }

        public void Load()
        {
            this.Model.Load();
        }
        
    }
}
