/*
 * Lists, in the search view's table, the GUIDs of geometry objects whose names contain the search
 * box text, ignoring case. CanRun limits the rule to an Activate action on a
 * CoolSimSearchViewSpec. DoWork reads the box, walks the room's geometry tree through find, joins
 * the matches into the table's DataPath, adds a Name column once and refreshes the table.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Specs;

namespace Welvoro.CoolSim.Scripts
{
    /// <summary>
    /// Activate rule of the Browser panel's search view ("Main Search"): lists in its table the
    /// room's objects whose name holds the text of its search box.
    /// </summary>
    [CompiledScript("MainSearch")]
    public class MainSearch : CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            return RuleAid.Action(context.GetDataItem("RuleAction")) == "Activate" && context.GetObject("Target") is CoolSimSearchViewSpec;
        }

        public override void DoWork(ICommContext context)
        {
            var search = (CoolSimSearchViewSpec)context.GetObject("Target");
            string text = ((SearchViewSpec)search["Search Input"]).ProxyValue;
            var table = (TableViewSpec)search["Search Table"];
            var found = new List<string>();
            var doc = context.CurrentApplication.Session.CurrentContext.CurrentRootDocument as IGeometryDocument;
            IGeometryComm room = doc?.GetGeometricRoot(context);
            // With no room or an empty box, found stays empty and DataPath becomes an empty
            // string.
            if (room != null && !string.IsNullOrEmpty(text))
            {
                // The text is lower-cased once here and each name in find, so "rack" matches "Rack
                // 3".
                find(room, text.ToLowerInvariant(), found, context);
            }
            // The table shows the objects its DataPath lists, by name.
            table.DataPath = string.Join(",", found);
            // The column is added only when missing, so repeated searches never duplicate it.
            if (!table.Contains("Name"))
            {
                table.Add(new ColumnViewSpec() { Name = "Name", Label = "Name", ColumnType = ColumnSizeType.Fill });
                table.RebuildControls(context, true);
            }
            table.RefreshValues(context, true);
        }

        /// <summary>
        /// Depth-first: a child is tested before its own children, and a nameless child is skipped
        /// but still searched below.
        /// </summary>
        private static void find(IGeometryComm geom, string text, List<string> found, ICommContext context)
        {
            foreach (IGeometryComm child in geom.GetAllGeometryChildren(context))
            {
                if (child.Name != null && child.Name.ToLowerInvariant().Contains(text))
                {
                    found.Add(child.GUID);
                }
                find(child, text, found, context);
            }
        }
    }
}
