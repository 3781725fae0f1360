/*
 * Label type that adds no members of its own; its constructor only runs the GuidComm constructor.
 */
using Welvoro;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Interfaces;

using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;


namespace Welvoro.Comm.Graphics.Geometry
{
    public class GraphicLabelComm : GuidComm
    {
        public GraphicLabelComm() : base()
        {
        }
    }
}
