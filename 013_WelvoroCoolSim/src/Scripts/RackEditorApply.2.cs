using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSim.Singletons;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;


namespace Welvoro.CoolSim.Scripts
{
    public partial class RackEditorApply : CompiledScriptEntry
    {
        /// <summary>
        /// Rack airflow: a rack holding servers reports its own flow rate; an empty rack has its
        /// airflow derived from heat load, liquid-removed heat, temperature rise and room air
        /// properties.
        /// </summary>
        private static double PerRackAirflow(dynamic rack, double heat, double rise, ICommContext context)
        {
            // Any server present means the stored flow rate wins, even when heat and rise are
            // given.
            if (rack.Servers.Count != 0)
            {
                return (rack.FlowRate).Value;
            }

            dynamic root = context.CurrentRootDocument as dynamic;
            // Room air density times specific heat, the volumetric heat capacity the airflow
            // derivation divides by.
            double densityTimesSpecificHeat = (double)(root.GetRoom().Density.Value * CoolSimConstants.Instance.SpecificHeatConstanat.Value);
            return RackLayout.ServerAirflow(heat, rack.HeatRejectedByLiquid.Value, rise, densityTimesSpecificHeat);
        }
    }
}
