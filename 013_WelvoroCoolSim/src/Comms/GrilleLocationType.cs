/*
 * Grille locations: the ceiling, one of four walls, or Custom at 5.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum GrilleLocationType
	{
		Ceiling = 0,
		PosXWall = 1,
		PosZWall = 2,
		NegXWall = 3,
		NegZWall = 4,
		Custom = 5
	}
}
