/*
 * VelocityIOPlane choices: XY, XZ or YZ, with Custom at 3.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum VelocityIOPlane
	{
		XY = 0,
		XZ = 1,
		YZ = 2,
		Custom = 3
	}
}
