/*
 * Flow directions along X and Y only, positive before negative.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum FlowDirectionType
	{
		Positive_X = 0,
		Negative_X = 1,
		Positive_Y = 2,
		Negative_Y = 3
	}
}
