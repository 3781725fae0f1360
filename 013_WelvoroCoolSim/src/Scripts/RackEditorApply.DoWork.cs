/*
 * Applies the rack-row editor's temporary fields to an editable copy of the row, then clears the
 * one-shot flags and tells the editor to refresh from that copy. DoWork reads each temp value
 * through EditorAid.Temp, acts on it, and resets flags such as RotateNum, SizeChanged,
 * TranslationChanged and DoRepair so the same edit is not replayed on the next run. A size change
 * raises TranslationChanged, so rack positions are reset in the same pass, right after the racks
 * are resized. PerRackAirflow supplies each rack's air flow whenever thermal values are written.
 */
using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSim.Singletons;
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;


namespace Welvoro.CoolSim.Scripts
{
    public partial class RackEditorApply : CompiledScriptEntry
    {
        /// <summary>
        /// A rack holding servers returns its stored FlowRate unchanged; an empty rack gets its air
        /// flow from RackLayout.ServerAirflow, using the given heat and rise, the rack's
        /// liquid-rejected heat, and one density-times-specific-heat factor.
        /// </summary>
        private static double PerRackAirflow(dynamic rack, double heat, double rise, ICommContext context)
        {
            if (rack.Servers.Count != 0)
            {
                return (rack.FlowRate).Value;
            }

            dynamic root = context.CurrentRootDocument as dynamic;
            // Room density and the specific-heat constant are multiplied once here and passed on
            // as a single factor.
            double densityTimesSpecificHeat = (double)(root.GetRoom().Density.Value * CoolSimConstants.Instance.SpecificHeatConstanat.Value);
            return RackLayout.ServerAirflow(heat, rack.HeatRejectedByLiquid.Value, rise, densityTimesSpecificHeat);
        }

        /// <summary>
        /// Writes the editor's values back to the rack row, acting on the flags the validate step
        /// raised: a rotation, a changed rack count, rack size or start edge, and the thermal
        /// values of the row or of the picked rack, whose air flow then follows from heat load and
        /// temperature rise. The editor is then refreshed from the edited copy.
        /// </summary>
        public override void DoWork(ICommContext context)
        {
            dynamic target = context.GetObject("Target");
            IGuiSetupAid aid = target.GetGuiAid();
            dynamic row = aid.GetFrontCopy(context);
            // Any object that is not a RackRow is left untouched, and no flag is cleared.
            if (!CommFactory.IsOfType(row.GetType(), "RackRow"))
                return;

            EditorSnap.Apply(aid, row, context);

            // RotateNum counts clockwise quarter turns: 1 clockwise, 2 a half turn, 3 counter-clockwise.
            int rotate = (int)EditorAid.Temp(aid, "RotateNum", context).Value;
            if (rotate == 1)
                row.RotateRackRow(RackRow.RotateDirection.Clockwise, context);
            else if (rotate == 2)
                row.RotateRackRow(RackRow.RotateDirection.Flip, context);
            else if (rotate == 3)
                row.RotateRackRow(RackRow.RotateDirection.Counterclockwise, context);
            // The rotation count is reset so that the turn is applied only once; a value outside 1
            // to 3 rotates nothing.
            EditorAid.Temp(aid, "RotateNum", context).Value = 0;

            int count = (int)EditorAid.Temp(aid, "NumberOfRacks", context).Value;
            // Racks are added or removed one at a time until the count matches, but removal stops
            // at one rack. For example, a count of 0 on a row of 3 racks removes 2 and leaves 1.
            while (row.Racks.Count < count)
                row.AddRack(context);
            while (row.Racks.Count > count && row.Racks.Count > 1)
                row.RemoveRack(context);

            // A null LastRackNum counts as rack 0.
            int index = (int)(EditorAid.Temp(aid, "LastRackNum", context).Value ?? 0);
            // allRacks is true when "All" is picked, or when the row does not specify its racks
            // individually.
            bool allRacks = Equals(EditorAid.Temp(aid, "Rack Number", context).Value, "All") || !Py.Truth(row.IndividualRackSpecification.Value);
            if (Py.Truth(EditorAid.Temp(aid, "SizeChanged", context).Value))
            {
                var size = new CBTriple<double>(EditorAid.Temp(aid, "Local Rack Size X", context).Value,
                    EditorAid.Temp(aid, "Local Rack Size Y", context).Value, EditorAid.Temp(aid, "Local Rack Size Z", context).Value);
                // The racks take the display units of the fields the sizes were typed in.
                var units = new CBTriple<string>(EditorAid.Temp(aid, "Local Rack Size X", context).PreferredUnits,
                    EditorAid.Temp(aid, "Local Rack Size Y", context).PreferredUnits, EditorAid.Temp(aid, "Local Rack Size Z", context).PreferredUnits);
                // An out-of-range index falls back to resizing every rack; for example, index 5 on
                // a row of 3 racks.
                if (allRacks || index < 0 || index >= row.Racks.Count)
                    row.SetAllRackSizes(size, units, context);
                else
                    row.SetIndividualRackSize(index, size, units, context);
                EditorAid.Temp(aid, "SizeChanged", context).Value = false;
                // Resized racks need new positions, so the translation block below runs in the
                // same pass.
                EditorAid.Temp(aid, "TranslationChanged", context).Value = true;
            }
            if (Py.Truth(EditorAid.Temp(aid, "TranslationChanged", context).Value))
            {
                var start = new CBTriple<double>(EditorAid.Temp(aid, "Start Point X", context).Value,
                    EditorAid.Temp(aid, "Start Point Y", context).Value, EditorAid.Temp(aid, "Start Point Z", context).Value);
                row.ResetRackPositions(start, new CBTriple<string>(EditorAid.Temp(aid, "Start Point X", context).PreferredUnits,
                    EditorAid.Temp(aid, "Start Point Y", context).PreferredUnits, EditorAid.Temp(aid, "Start Point Z", context).PreferredUnits), context);
                EditorAid.Temp(aid, "TranslationChanged", context).Value = false;
            }
            row.RackSpace.Value = EditorAid.Temp(aid, "SpaceBetweenRacks", context).Value;

            string flowType = Py.Str(EditorAid.Temp(aid, "FlowDirectionChoice", context).Value);
            RackFlowType parsedFlow;
            // If the choice is not a RackFlowType name, hasFlowType is false and no rack's flow
            // type changes.
            bool hasFlowType = Enum.TryParse(flowType, out parsedFlow);

            double heat = EditorAid.Temp(aid, "Local Heat Load", context).Value;
            double rise = EditorAid.Temp(aid, "Local Expected Temperature Rise", context).Value;
            double liquid = EditorAid.Temp(aid, "heat rejected by liquid", context).Value;
            // The racks are copied into a list so that it can be narrowed to the picked rack.
            List<dynamic> racks = new List<dynamic>();
            foreach (dynamic rack in row.Racks)
                racks.Add(rack);
            // Only in all-racks mode are the row's own thermal fields written. With an
            // out-of-range index and a single pick, the list still holds every rack.
            if (allRacks)
            {
                row.HeatLoad.Value = heat;
                row.HeatLoad.PreferredUnits = EditorAid.Temp(aid, "Local Heat Load", context).PreferredUnits;
                row.TempRiseExpected.Value = rise;
                row.HeatRejectedByLiquid.Value = liquid;
                row.TempRise.Value = EditorAid.Temp(aid, "Local Temperature Rise", context).Value;
            }
            else if (index >= 0 && index < racks.Count)
            {
                racks = new List<dynamic> { racks[index] };
            }
            // With individual racks and All picked the fields show the row's values: a value goes to
            // every rack only when its field is the view that changed; each rack keeps the others.
            Func<string, bool> typed = path => !allRacks || !Py.Truth(row.IndividualRackSpecification.Value) || context.GetObject("ViewThatChanged") == aid.GetCachedViewSpec(path, context);
            // Air flow is recomputed only when at least one of the three thermal fields is
            // applied.
            bool thermal = typed("Local Heat Load") || typed("Local Expected Temperature Rise") || typed("heat rejected by liquid");
            foreach (dynamic rack in racks)
            {
                if (typed("Local Heat Load")) rack.HeatLoad.Value = heat;
                if (typed("Local Expected Temperature Rise")) rack.TempRiseExpected.Value = rise;
                if (typed("heat rejected by liquid")) rack.HeatRejectedByLiquid.Value = liquid;
                if (hasFlowType && typed("FlowDirectionChoice"))
                    rack.FlowTypeInteger.Value = (int)parsedFlow;
                if (thermal)
                    rack.FlowRate.Value = PerRackAirflow(rack, rack.HeatLoad.Value, rack.TempRiseExpected.Value, context);
            }
            // The row's per-rack air flow is taken from the last rack in the list.
            if (allRacks && thermal && racks.Count > 0)
                row.FlowRatePerRack.Value = racks[racks.Count - 1].FlowRate.Value;
            EditorAid.Temp(aid, "Estimate Button Pressed", context).Value = false;

            if (Py.Truth(EditorAid.Temp(aid, "DoRepair", context).Value))
            {
                EditorAid.Temp(aid, "DoRepair", context).Value = false;
                // The flag is cleared before Repair runs, and Repair is given an empty options
                // dictionary.
                row.Repair(new Dictionary<string, dynamic>(), context);
            }
            EditorAid.Temp(aid, "RefreshAll", context).Value = false;
            aid.ScriptRequestsRefresh = false;
            // The editor is asked to refresh from the edited copy rather than by the plain refresh
            // request.
            aid.ScriptRequestsRefreshFromCopy = true;
        }
    }
}
