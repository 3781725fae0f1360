/*
 * Flow types: FrontFlow at 0, UpFlow at 1, DownFlow at 2.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum FlowType
	{
		FrontFlow = 0,
		UpFlow = 1,
		DownFlow = 2
	}
}
