/*
 * CondensorType choices: AirCooled, WaterCooled, or Unknown at 2.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum CondensorType
	{
		AirCooled = 0,
		WaterCooled = 1,
        Unknown = 2
	}
}
