/*
 * Toggles heat-based rack coloring on the current document's rack row container, then updates a
 * color band so it shows the new state.
 */
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms;

namespace Welvoro.CoolSim.Actions
{
	class ActionRackColoring : ActionGuiCommand
	{
		/// <summary>
		/// Created on the first run that finds a container, then reused by later runs of this
		/// action instance.
		/// </summary>
		private ColorBand m_colorBand;
		protected override void run(ICommBase caller, CommandEventArgs args)
		{
			doAction(string.Empty, string.Empty, caller, args);
		}

		protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
		{
			RackRowContainer c = RackRowContainer.InDocument(args.Context.CurrentRootDocument);
			// A document without a rack row container leaves everything unchanged, and no band is
			// created.
			if (c == null)
				return;

			if (m_colorBand == null)
				m_colorBand = new ColorBand(args.Context);
			// The flag is flipped before Update, so the band is refreshed against the new setting.
			c.HeatBasedViewRackColorON = !c.HeatBasedViewRackColorON;
			m_colorBand.Update(args.Context);
		}
	}
}
