using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Scripts
{
    /// <summary>
    /// Rebuild rule of the Browser panel's Overview tab (and its trigger on graphics changes):
    /// fills its "Overview Tree" with the room and what it holds, one item per object, each
    /// pointing at its object by DataPath.
    /// </summary>
    [CompiledScript("OverviewTree")]
    public class OverviewTree : TreeBuilderScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            var tab = context.GetObject("ViewSpec") as IContainerComm;
            return tab != null && tab.Contains("Overview Tree");
        }

        public override void DoWork(ICommContext context)
        {
            var tree = (NodeViewSpec)((IContainerComm)context.GetObject("ViewSpec"))["Overview Tree"];
            tree.Clear<IViewSpec>();
            var doc = context.CurrentApplication.Session.CurrentContext.CurrentRootDocument as IGeometryDocument;
            IGeometryComm room = doc?.GetGeometricRoot(context);
            if (room != null)
            {
                add(tree, room, context);
            }
            // In the tab's own rebuild the tree's controls are made after this; later runs remake them.
            if (tree.ControlProxy != null)
            {
                tree.RebuildControls(context, true);
            }
        }

        private static void add(NodeViewSpec parent, IGeometryComm geom, ICommContext context)
        {
            var item = new TreeItemViewSpec() { Name = geom.GUID, Label = geom.Name, DataPath = geom.GUID };
            parent.Add(item);
            // Servers are parts of their rack, as in the Model Tree.
            foreach (IGeometryComm child in geom.GetAllGeometryChildren(context))
            {
                if (!(child is ServerBase))
                {
                    add(item, child, context);
                }
            }
        }
    }
}
