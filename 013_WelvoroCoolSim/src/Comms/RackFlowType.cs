/*
 * Rack flow paths numbered 0 to 3, from FrontRear to BottomTop.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum RackFlowType
	{
		FrontRear = 0,
		FrontTop = 1,
		FrontRearTop = 2,
		BottomTop = 3
	}
}
