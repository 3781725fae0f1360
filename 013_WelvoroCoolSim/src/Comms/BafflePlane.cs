/*
 * Plane of a baffle: XY, XZ or YZ, with Custom at 3.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum BafflePlane
	{
		XY = 0,
		XZ = 1,
		YZ = 2,
		Custom = 3
	}
}
