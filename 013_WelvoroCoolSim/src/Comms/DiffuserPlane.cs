/*
 * Diffuser plane choices: XY, XZ or YZ, numbered 0 to 2.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum DiffuserPlane
	{
		XY = 0,
		XZ = 1,
		YZ = 2
	}
}
