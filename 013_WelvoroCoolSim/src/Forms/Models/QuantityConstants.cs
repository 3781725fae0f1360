/*
 * Exposes quantity names as read-only string properties, each returning exactly its own property
 * name, such as "Power" from Power.
 */
namespace Welvoro.CoolSim.Forms.Models
{
    public class QuantityConstants
    {
        public string CoolingCapacity
        {
            get { return "CoolingCapacity"; }
        }

        public string Power
        {
            get { return "Power"; }
        }

        public string VolumeFlowRate
        {
            get { return "VolumeFlowRate"; }
        }

        public string RelativeTemperature
        {
            get { return "RelativeTemperature"; }
        }

        public string Temperature
        {
            get { return "Temperature"; }
        }
    }
}
