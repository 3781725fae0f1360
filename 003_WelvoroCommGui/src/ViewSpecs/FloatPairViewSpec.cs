/*
 * A float view spec whose only change is setting the float-pair control type.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	public class FloatPairViewSpec: FloatViewSpec
	{
		public FloatPairViewSpec()
		{
			m_type = ControlTypes.FloatPair;
		}
	}
}
