/*
 * Same members and values as RSTriggerCriteria, from Avg at 0 through Unknown at 4.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum TriggerCriteria
	{
		Avg = 0,
		Rms = 1,
		Max = 2,
		Min = 3,
        Unknown = 4
	}
}
