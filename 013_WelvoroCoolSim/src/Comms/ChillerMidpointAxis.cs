/*
 * Axis for a chiller midpoint: X, Z, or Unknown_Axis at 2.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum ChillerMidpointAxis
	{
		X_Axis = 0,
		Z_Axis = 1,
        Unknown_Axis = 2
	}
}
