/*
 * A graphics main view that supplies a CoolSimGraphicsViewportViewSpec as its viewport and passes
 * every command event to the base handler unchanged.
 */
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.ViewSpecs;
using Welvoro.Comm.Base;

namespace Welvoro.CoolSim.Specs
{
	public class CoolSimGraphicsMainViewSpec : GraphicsMainViewSpec
	{
		protected override GraphicsViewportViewSpec getViewportViewSpec(ICommContext context)
		{
			return new CoolSimGraphicsViewportViewSpec();
		}

		public override void HandleCommandEvent(ICommBase sender, Welvoro.Comm.Commands.CommandEventArgs args)
		{
			base.HandleCommandEvent(sender, args);
		}
	}
}
