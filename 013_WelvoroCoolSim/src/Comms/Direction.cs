/*
 * Six axis directions, positive before negative, for X, Y and Z.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum Direction
	{
		POS_X = 0,
		NEG_X = 1,
		POS_Y = 2,
		NEG_Y = 3,
		POS_Z = 4,
		NEG_Z = 5
	}
}
