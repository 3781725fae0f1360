/*
 * Chiller water reset choices: Fixed, BasedonDBT, or Unknown at 2.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum ChillerWaterResetType
	{
		Fixed = 0,
		BasedonDBT = 1,
        Unknown = 2
	}
}
