/*
 * Chiller kinds numbered 0 to 3, with Unknown at 4.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum ChillerType
	{
		Reciprocating = 0,
		Screw = 1,
		Scroll = 2,
		Centrifugal = 3,
        Unknown = 4
	}
}
