/*
 * Performance data choices numbered 0 to 3, from Cooling to Additional.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum PerformanceDataMethod
	{
		Cooling = 0,
		Temperature = 1,
		TemperatureDrop = 2,
		Additional = 3
	}
}
