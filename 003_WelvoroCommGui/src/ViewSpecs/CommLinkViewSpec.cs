/*
 * String view spec whose only difference from its base is setting the control type to CommLink.
 */
using Welvoro.Comm.Commands;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Context;

using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	public class CommLinkViewSpec : StringViewSpec
	{
		public CommLinkViewSpec()
			: base()
		{
			m_type = ControlTypes.CommLink;
		}
	}
}
