/*
 * Puts a CoolSimGraphicsViewportViewSpec in the viewport of the canvas main view. Command handling
 * is left to the base class.
 */
using System.Windows;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.ViewSpec;
using Welvoro.Comm.Graphics.ViewSpecs;
using Welvoro.Comm.Gui;

namespace Welvoro.CoolSim.Specs
{
    public class CanvasMainViewSpec : CSCanvasGraphicsMainViewSpec
    {
        protected override GraphicsViewportViewSpec getViewportViewSpec(ICommContext context)
        {
            return new CoolSimGraphicsViewportViewSpec();
        }

        /// <summary>
        /// Only forwards to the base handler, so commands act as they do in
        /// CSCanvasGraphicsMainViewSpec.
        /// </summary>
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            base.HandleCommandEvent(sender, args);
        }
    }
}
