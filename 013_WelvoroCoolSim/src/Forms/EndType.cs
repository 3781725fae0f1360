/*
 * How a form ended: Ok at 0 or Cancel at 1.
 */
namespace Welvoro.CoolSim.Forms
{
	public enum EndType
	{
		Ok = 0,
		Cancel = 1
	}
}
