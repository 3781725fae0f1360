/*
 * Block kinds, numbered explicitly from 0 to 11 and ending with NotSpecified at 11.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum BlockTypes
	{
		General = 0,
		Column = 1,
		Beam = 2,
		BeamX = 3,
		BeamZ = 4,
		CableTrayOH = 5,
		CableTrayUF = 6,
		BlockUF = 7,
        InRoom = 8,
        Plenum = 9,
        Ceiling = 10,
		NotSpecified = 11,
	}
}
