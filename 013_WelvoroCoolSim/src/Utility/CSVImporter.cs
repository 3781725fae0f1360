/*
 * Writes heat loads read from a HeatLoadCsv into the racks and rack rows of the current CoolSim
 * document, then reports the result in a message box. Rows and racks from the first
 * RackRowContainer are first indexed by name. A first pass applies loads that name a row to that
 * row and to each of its racks. A second pass applies loads that name a single rack and switches
 * that rack's row to per-rack specification. Outcome collects the counts and skipped names, builds
 * the message text, and chooses the icon.
 */
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Singletons;

namespace Welvoro.CoolSim.Utility
{
    public class CSVImporter
    {
        public const string Caption = "Import Rack Heat Loads";

        public void Upload(HeatLoadCsv file, ICommContext context)
        {
            var doc = (CoolSimDoc)((CommBase)(CoolSimApplication)context.CurrentApplication).CurrentContext.CurrentRootDocument;
            var outcome = new HeatLoadCsv.Outcome();

            // Names are matched case-insensitively. Each name maps to a list, so a name used more
            // than once is reported as Shared instead of one match being picked.
            var byRow = new Dictionary<string, List<RackRow>>(System.StringComparer.OrdinalIgnoreCase);
            var byRack = new Dictionary<string, List<Rack>>(System.StringComparer.OrdinalIgnoreCase);
            var rowOf = new Dictionary<Rack, RackRow>();
            // Only containers[0] is scanned.
            var containers = doc.GetCommChildrenByType("RackRowContainer", true);
            if (containers != null && containers.Count > 0)
                foreach (var row in ((RackRowContainer)containers[0]).OfType<RackRow>())
                {
                    add(byRow, row.Name, row);
                    foreach (var rack in row.Racks.OfType<Rack>())
                    {
                        rowOf[rack] = row;
                        add(byRack, rack.Name, rack);
                    }
                }

            // Without racks there is nothing to match, so the room is never read and the dialog
            // reports NoRacksInModel.
            if (rowOf.Count == 0)
            {
                outcome.NoRacksInModel = true;
                Show(outcome.Message(file), outcome.AllSet(file));
                return;
            }

            var room = doc.GetRoom();
            // Density times specific heat gives the divisor that turns watts into airflow in
            // setRack.
            double rhoCp = room.Density.Value * CoolSimConstants.Instance.SpecificHeatConstanat.Value;

            var touchedRacks = new HashSet<Rack>();
            var touchedRows = new HashSet<RackRow>();
            var zeroRacks = new HashSet<Rack>();

            foreach (var load in file.Loads)
            {
                List<RackRow> rows;
                // Names that match no row are left for the second pass.
                if (!byRow.TryGetValue(load.Name, out rows)) continue;
                if (rows.Count > 1) { outcome.Shared.Add(load.Name); continue; }
                var row = rows[0];
                if (row.ThermalSpecification == RackThermalSpecification.TemperatureRise)
                { outcome.ByTemperatureRise.Add(row.Name); continue; }

                row.HeatLoad.Value = load.Watts;
                // RefreshRackValue runs only for rows that are not set rack by rack and have a
                // positive expected rise. It runs before the racks' own values are written.
                if (!row.IndividualRackSpecification.Value && row.TempRiseExpected.Value > 0)
                    row.RefreshRackValue(room);

                foreach (var rack in row.Racks.OfType<Rack>())
                    if (setRack(rack, row, load, rhoCp, outcome, touchedRacks, zeroRacks)) touchedRows.Add(row);
            }

            foreach (var load in file.Loads)
            {
                // A row name takes precedence: a rack sharing a row's name is never set by name.
                if (byRow.ContainsKey(load.Name)) continue;
                List<Rack> racks;
                if (!byRack.TryGetValue(load.Name, out racks)) { outcome.Missing.Add(load.Name); continue; }
                if (racks.Count > 1) { outcome.Shared.Add(load.Name); continue; }
                var rack = racks[0];
                var row = rowOf[rack];
                if (row.ThermalSpecification == RackThermalSpecification.TemperatureRise)
                { outcome.ByTemperatureRise.Add(rack.Name); continue; }
                if (isServerBuilt(rack)) { outcome.ServerBuilt.Add(rack.Name); continue; }

                // Without this switch, the row's load would govern its racks again. A row is
                // recorded once, because the flag is already true on its next rack.
                if (!row.IndividualRackSpecification.Value)
                {
                    row.IndividualRackSpecification.Value = true;
                    outcome.Switched.Add(row.Name);
                }
                if (setRack(rack, row, load, rhoCp, outcome, touchedRacks, zeroRacks)) touchedRows.Add(row);
            }

            outcome.Racks = touchedRacks.Count;
            outcome.Rows = touchedRows.Count;
            outcome.Zero = zeroRacks.Count;
            // The document is marked changed only when at least one rack was actually set.
            if (touchedRows.Count > 0) doc.DocumentHasChanged(context);

            Show(outcome.Message(file), outcome.AllSet(file));
        }

        private static void add<T>(Dictionary<string, List<T>> byName, string name, T item)
        {
            // Racks or rows with empty names are not indexed, so no line can reach them.
            if (string.IsNullOrEmpty(name)) return;
            List<T> list;
            if (!byName.TryGetValue(name, out list)) byName[name] = list = new List<T>();
            list.Add(item);
        }

        /// <summary>
        /// A rack whose heat load comes from the servers it holds in Rack
        /// Builder, rather than from a total heat load.
        /// </summary>
        private static bool isServerBuilt(Rack rack)
        {
            return rack.Servers.Count > 0 && !rack.UseTotalHeatLoad.Value;
        }

        private static bool setRack(Rack rack, RackRow row, HeatLoadCsv.Load load, double rhoCp, HeatLoadCsv.Outcome outcome, HashSet<Rack> set, HashSet<Rack> zero)
        {
            // A rack can reach this check from both passes, so its name is added only once.
            // Returning false keeps its row from being counted.
            if (isServerBuilt(rack))
            {
                if (!outcome.ServerBuilt.Contains(rack.Name)) outcome.ServerBuilt.Add(rack.Name);
                return false;
            }

            double watts = load.Watts;
            rack.HeatLoad.Value = watts;

            double deltaT = rack.TempRiseExpected.Value;
            // For example, 12000 W with 25% rejected by liquid, rhoCp 1200 and a rise of 10 gives
            // 12000 × 0.75 / 12000 = 0.75. A rise or rhoCp of zero leaves the flow rate unchanged.
            if (deltaT > 0 && rhoCp > 0)
                rack.FlowRate.Value = System.Math.Round(watts * (1 - rack.HeatRejectedByLiquid.Value / 100) / (rhoCp * deltaT), 6);

            set.Add(rack);
            // Load.Watts turns 0 kW into 1 W, and this set counts those racks. A later nonzero
            // load for the same rack takes it back out.
            if (load.Kilowatts == 0) zero.Add(rack); else zero.Remove(rack);
            return true;
        }

        /// <summary>
        /// The Information icon is used only when allSet is true; any skip, or no rack being set,
        /// gives the Warning icon.
        /// </summary>
        private static void Show(string message, bool allSet = false)
        {
            DaylightMessageBox.Show(message, Caption, MessageBoxButtons.OK,
                allSet ? MessageBoxIcon.Information : MessageBoxIcon.Warning);
        }
    }
}
