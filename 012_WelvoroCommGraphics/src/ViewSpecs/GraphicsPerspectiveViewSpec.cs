/*
 * A tab view spec whose only own behaviour is tagging itself with the graphics perspective window
 * control type.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.Comm.Graphics.ViewSpecs
{
    public class GraphicsPerspectiveViewSpec : TabViewSpec
    {
        public GraphicsPerspectiveViewSpec()
        {
            m_type = ControlTypes.GraphicsPerspectiveWin;
        }

        /// <summary>
        /// Adds no setup of its own and only defers to the base.
        /// </summary>
        public override void InitializeSpec(ICommContext context, bool recurse)
        {            
            base.InitializeSpec(context, recurse);  
        }
    }
}
