/*
 * CracCoolingMethod choices numbered 0 to 3, from CoolingCapacity to SupplyTemperature.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum CracCoolingMethod
	{
		CoolingCapacity = 0,
		TemperatureDrop = 1,
		PerformanceData = 2,
		SupplyTemperature = 3
	}
}
