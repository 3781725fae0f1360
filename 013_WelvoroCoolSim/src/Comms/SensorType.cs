/*
 * Sensor kinds: TemperatureType at 0, PressureType at 1, Unknown at 2.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum SensorType
	{
		TemperatureType = 0,
		PressureType = 1,
        Unknown = 2
	}
}
