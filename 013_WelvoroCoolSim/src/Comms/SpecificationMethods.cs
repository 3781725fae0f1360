/*
 * Specification methods numbered 0 to 3, with the same member names as CracCoolingMethod.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum SpecificationMethods
	{
		CoolingCapacity = 0,
		TemperatureDrop = 1,
		PerformanceData = 2,
		SupplyTemperature = 3
	}
}
