using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Forms.Views
{
    /// <summary>
    /// The part-load coefficients of a pump, in the coefficients table.
    /// </summary>
    public class PumpPartLoadCoefficientsTableView : CoefficientsTableView
    {
        public PumpPartLoadCoefficientsTableView(ICommContext context)
            : base(context)
        {
            Text = "Pump Part Load Coefficients";
        }
    }
}
