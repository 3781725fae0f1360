using System.Collections.Generic;
using System.Linq;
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
    /// Rebuild rule of the Browser panel's Overview tab (and of its triggers): fills its
    /// "Overview Tree" with the room and what it holds, one item per object, each pointing at its
    /// object by DataPath; a row picked in the tree selects its object.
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
            if ((string)context.GetDataItem("RunCommandName") == "Selected")
            {
                var picked = tree.GetCommChildren<TreeItemViewSpec>(true).FirstOrDefault(i => i.GUID == (string)context.GetDataItem("SelectedId"));
                if (picked != null)
                {
                    context.CurrentApplication.AppSpec.SelectObject(picked.DataPath, context);
                }
                return;
            }
            var doc = context.CurrentApplication.Session.CurrentContext.CurrentRootDocument as IGeometryDocument;
            IGeometryComm room = doc?.GetGeometricRoot(context);
            // The graphics engine also asks after a mere selection or view change: a tree that
            // already lists the objects stays as it is.
            var listed = new List<string>();
            var shown = new List<string>();
            if (room != null)
            {
                add(null, room, listed, context);
            }
            rows(tree, shown);
            if (listed.SequenceEqual(shown))
            {
                return;
            }
            tree.Clear<IViewSpec>();
            if (room != null)
            {
                add(tree, room, listed, context);
            }
            // In the tab's own rebuild the tree's controls are made after this; later runs remake them.
            if (tree.ControlProxy != null)
            {
                tree.RebuildControls(context, true);
            }
        }

        // Adds an item for the object and its parts under parent (none: only lists them).
        private static void add(NodeViewSpec parent, IGeometryComm geom, List<string> listed, ICommContext context)
        {
            listed.Add(geom.GUID + " " + geom.Name);
            TreeItemViewSpec item = null;
            if (parent != null)
            {
                item = new TreeItemViewSpec() { Name = geom.GUID, Label = geom.Name, DataPath = geom.GUID };
                parent.Add(item);
            }
            // Servers are parts of their rack, as in the Model Tree.
            foreach (IGeometryComm child in geom.GetAllGeometryChildren(context))
            {
                if (!(child is ServerBase))
                {
                    add(item, child, listed, context);
                }
            }
        }

        private static void rows(IContainerComm spec, List<string> shown)
        {
            foreach (TreeItemViewSpec item in spec.GetCommChildren<TreeItemViewSpec>(false))
            {
                shown.Add(item.DataPath + " " + item.Label);
                rows(item, shown);
            }
        }
    }
}
