/*
 * Where a baffle sits: custom, in the room, in the plenum or in the ceiling.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum BaffleLocation
	{
		Custom = 0,
		InRoom = 1,
		InPlenum = 2,
		InCeiling = 3
	}
}
