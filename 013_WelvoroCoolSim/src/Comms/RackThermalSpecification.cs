/*
 * Rack thermal input: HeatLoad at 0 or TemperatureRise at 1.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum RackThermalSpecification
	{
		HeatLoad = 0,
		TemperatureRise = 1
	}
}
