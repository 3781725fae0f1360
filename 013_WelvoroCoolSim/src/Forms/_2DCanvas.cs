/*
 * Plain form whose designer part hosts an EnergyCanvas in an ElementHost that fills its layout
 * cell.
 */
namespace Welvoro.CoolSim.Forms
{
    using Welvoro.CoolSim.Forms.UserControls;
    using Welvoro.CoolSim.Forms.Models;
    using Welvoro.CoolSim.Forms.Views;
    using System.Windows.Forms;

    public partial class _2DCanvas : System.Windows.Forms.Form
    {
        public _2DCanvas()
        {
            this.InitializeComponent();
        }

        
    }
}
