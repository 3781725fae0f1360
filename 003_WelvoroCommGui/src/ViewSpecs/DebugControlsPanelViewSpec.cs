using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Values;
using Welvoro.Comm.Values.Filters;
using Welvoro.Comm.Environment;
using Welvoro.Comm.Persona;

using System.Windows.Forms;
using Welvoro.Comm.Schema;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Mirror;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	/// <summary>
	/// Panel holding the debug controls; it keeps PanelViewSpec behaviour and sets only its control
	/// type.
	/// </summary>
	public class DebugControlsPanelViewSpec : PanelViewSpec
	{
		public DebugControlsPanelViewSpec()
			: base()
		{
			m_type = ControlTypes.DebugControlsPanel;
		}
	}
}
