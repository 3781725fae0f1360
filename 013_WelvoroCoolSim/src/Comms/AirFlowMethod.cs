/*
 * Choices for how air flow is specified, numbered 0 to 2.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum AirFlowMethod
	{
		Constant = 0,
		FanCurveData = 1,
        VariableFrequencyDrive = 2
	}
}
