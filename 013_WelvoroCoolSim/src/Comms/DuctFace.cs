/*
 * Duct faces: minimum faces 0 to 2, maximum faces 3 to 5, Unknown at 6.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum DuctFace
	{
		XMinFace = 0,
		YMinFace = 1,
		ZMinFace = 2,
		XMaxFace = 3,
		YMaxFace = 4,
		ZMaxFace = 5,
        Unknown = 6
	}
}
