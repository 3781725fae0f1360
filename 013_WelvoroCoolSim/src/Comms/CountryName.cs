/*
 * A single country member, UnitedStates, with the value 0.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum CountryName
	{
		UnitedStates = 0
	}
}
