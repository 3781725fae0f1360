/*
 * Writes the group section of a generated Python-style parameter script: the group count, the
 * largest group size, and per-group name tables. A first pass over the groups collects item counts
 * so the tables can be sized before any entry is written. A scan of active geometry then maps
 * converted names to their originals, and a second group pass fills the tables.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GeneratePara : CompiledScriptEntry
    {
        private void GroupSetup(ICommContext context)
        {
            dynamic doc = m_doc;
            Print( "#------------------------------------------------------------------------");
            Print( "#------------------Group Setup ----------------------------------------");
            Print( "#------------------------------------------------------------------------");

            // Counts are gathered first because the table sizes are printed before any entry.
            List<int> groupItemCounts = new List<int>();
            foreach (dynamic group in m_geometryGroupContainer)
            {
                dynamic items = group.GetAllItems();
                groupItemCounts.Add(items.Count);
            }

            Print("CS_group_count = ", m_geometryGroupContainer.Count);
            // With no groups only the count is printed, and Max never runs on an empty list.
            if (m_geometryGroupContainer.Count != 0)
            {
                Print("CS_group_max_item_count = ", groupItemCounts.Max());
                this.Print("CS_group_name = [0]*" + Py.Str(m_geometryGroupContainer.Count));
                // With 3 groups whose largest holds 4 items, this prints [[0]* 4 for i in range
                // (3)], which gives each group its own row.
                this.Print("CS_group_item_name = ["
                            + "[0]* "
                            + Py.Str(groupItemCounts.Max())
                            + " for i in range ("
                            + Py.Str(m_geometryGroupContainer.Count)
                            + ")]");

                // Pre-scan geometry tree to detect name collisions
                Dictionary<string, HashSet<string>> convertedNameToOriginalNames = new Dictionary<string, HashSet<string>>();
                var geoRoot = ((IGeometryDocument)m_doc).GetGeometricRoot(context);
                foreach (IGeometryComm comm in geoRoot.GetAllGeometryChildren(context))
                {
                    // Only active geometry with a non-empty name is checked for name collisions.
                    if (comm.IsGeometryActive && !string.IsNullOrEmpty(comm.Name))
                    {
                        string converted = Welvoro.CoolSim.Forms.Models.RackLayout.SolverName(comm.Name);
                        if (!convertedNameToOriginalNames.TryGetValue(converted, out var originalSet))
                        {
                            convertedNameToOriginalNames[converted] = originalSet = new HashSet<string>();
                        }
                        originalSet.Add(comm.Name);
                    }
                }

                int i = 0;
                foreach (dynamic group in m_geometryGroupContainer)
                {
                    dynamic items = group.GetAllItems();
                    Print( "CS_group_name[" + Py.Str(i) + "] = \"" + Py.Str(group.Name) + "\"");

                    int j = 0;
                    foreach (dynamic item in items)
                    {
                        string Item_str = Py.Str(j);

                        // Items whose data path finds nothing are skipped without advancing j, so
                        // later items move left and the end of the row keeps its 0 placeholders.
                        if (doc.FindObject<ICommBase>(item.DataPath.Value, context) != null)
                        {
                            string itemName = ConvertName(doc.FindObject<ICommBase>(item.DataPath.Value, context).Name, "GroupItem", j);

                            // When two distinct original names convert to one key, its set holds 2
                            // entries and the item is written as an empty string. A name missing
                            // from the map is kept.
                            bool ambiguous = convertedNameToOriginalNames.TryGetValue(itemName, out var originalNamesSet)
                                             && originalNamesSet.Count > 1;
                            Print("CS_group_item_name[" + Py.Str(i) + "][" + Item_str + "] = \"" +
                                  (ambiguous ? "" : itemName) + "\"");
                            j++;
                        }
                    }
                    i++;
                }
            }
        }
    }
}
