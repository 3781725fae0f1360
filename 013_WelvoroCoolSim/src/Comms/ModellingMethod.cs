/*
 * Modelling method choices numbered 0 and 1, with Unknown at 2.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum ModellingMethod
	{
		ElectricPowerPerUnitOfFlow = 0,
		BaselineMethod = 1,
        Unknown = 2
	}
}
