/*
 * Panel view spec whose only behaviour is setting the DebugControlsPanel control type; everything
 * else is inherited from PanelViewSpec.
 */
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Commands;

using System.Windows.Forms;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	public class DebugControlsPanelViewSpec : PanelViewSpec
	{
		public DebugControlsPanelViewSpec()
			: base()
		{
			m_type = ControlTypes.DebugControlsPanel;
		}
	}
}
