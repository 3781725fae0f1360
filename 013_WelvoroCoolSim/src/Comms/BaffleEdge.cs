/*
 * Baffle edges along X, Y and Z, plus Unknown_Edge at 6.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum BaffleEdge
	{
		X_Start_Edge = 0,
		X_End_Edge = 1,
		Y_Start_Edge = 2,
		Y_End_Edge = 3,
		Z_Start_Edge = 4,
		Z_End_Edge = 5,
        Unknown_Edge = 6
	}
}
