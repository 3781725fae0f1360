/*
 * Keeps a row of racks and the devices stacked in their U slots. It checks placements, moves,
 * resizes and names, and it works out a rack's heat, airflow and liquid share from its servers.
 * Edits that can fail return an empty string on success and a message otherwise, and they check
 * everything before changing anything. MarkLoaded snapshots the row so that Changes can later
 * compare each rack by its index against that snapshot. RhoCp must be set before the Set…Values
 * methods or AddToRacks, because they use it to recompute airflow.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Welvoro.CoolSim.Forms.Models
{
    public sealed class RackLayout
    {
        /// <summary>
        /// The order matters: MoveGroup and CheckMoveGroup treat "next along" as the next index in
        /// this list, and Changes pairs each rack with the snapshot at the same index.
        /// </summary>
        public List<RackColumn> Racks = new List<RackColumn>();

        // The racks as they were last loaded, so a refresh only offers what actually changed.
        private List<RackColumn> m_loaded = new List<RackColumn>();
        /// <summary>
        /// Divisor in ServerAirflow; while it is 0, every recomputed airflow comes out 0.
        /// </summary>
        public double RhoCp;

        /// <summary>
        /// Each column and each device goes through a clone, so later edits to Racks do not reach
        /// the snapshot that Changes compares against.
        /// </summary>
        public void MarkLoaded() => m_loaded = Racks.Select(cloneColumn).ToList();

        // A name the solver can use (no backticks, dots, slashes, maths, or other spaces).
        public static string SolverName(string text)
        {
            // Each listed character becomes one underscore, so the trimmed length is kept; "Rack
            // A.1" becomes "Rack_A_1". Null is treated as empty.
            char[] reserved = " `,.{}/!\\<>@#$%^&*\'\";():|[]?+=-".ToCharArray();
            char[] chars = (text ?? "").Trim().ToCharArray();
            for (int i = 0; i < chars.Length; i++)
                if (Array.IndexOf(reserved, chars[i]) >= 0) chars[i] = '_';
            return new string(chars);
        }

        /// <summary>
        /// Only the share of heat not taken by liquid is carried by air: heat 1000, liquid 20, rise
        /// 10, rhoCp 1.2 gives (1000 − 200) / 12 = 66.666667 after rounding to six places. A zero
        /// heat, rise or rhoCp returns 0 instead of dividing.
        /// </summary>
        public static double ServerAirflow(double heat, double liquidPercent, double rise, double rhoCp)
        {
            if (heat == 0 || rise == 0 || rhoCp == 0) return 0;
            return Math.Round((heat - heat / 100 * liquidPercent) / (rhoCp * rise), 6);
        }

        /// <summary>
        /// A rack without servers reports its own stored values; a rack with servers ignores those
        /// and sums its servers.
        /// </summary>
        public static double Heat(RackColumn rack) => !rack.HasServers ? rack.HeatLoad : rack.Servers.Sum(s => s.HeatLoad);
        public static double Airflow(RackColumn rack) => !rack.HasServers ? rack.Airflow : rack.Servers.Sum(s => s.Airflow);

        // The share of a rack's heat the liquid removes, weighted by each server's own heat;
        // as a single server, that is the server's own liquid percent.
        public static double LiquidPercent(RackColumn rack)
        {
            // A rack without servers uses its own stored percent.
            if (!rack.HasServers) return rack.LiquidPercent;
            double heat = rack.Servers.Sum(s => s.HeatLoad);
            // With no server heat there is nothing to weight by, so 0 avoids a division by zero.
            if (heat == 0) return 0;
            // For servers of 1000 at 50% and 3000 at 10%, this is (500 + 300) / 4000 × 100 = 20.
            return rack.Servers.Sum(s => s.HeatLoad / 100 * s.LiquidPercent) / heat * 100;
        }

        /// <summary>
        /// Copies the server totals onto the rack's own fields so they agree with Heat, Airflow and
        /// LiquidPercent; a rack without servers keeps whatever was typed in.
        /// </summary>
        public static void KeepTotals(RackColumn rack)
        {
            if (!rack.HasServers) return;
            rack.LiquidPercent = LiquidPercent(rack);
            rack.HeatLoad = Heat(rack);
            rack.Airflow = Airflow(rack);
        }

        /// <summary>
        /// Airflow is never taken from the caller; it is derived from the new values and RhoCp.
        /// </summary>
        public void SetServerValues(RackDevice server, double heat, double rise, double liquidPercent)
        {
            server.HeatLoad = heat;
            server.TempRise = rise;
            server.LiquidPercent = liquidPercent;
            server.Airflow = ServerAirflow(heat, liquidPercent, rise, RhoCp);
        }

        public void SetRackValues(RackColumn rack, double heat, double rise, double liquidPercent)
        {
            rack.HeatLoad = heat;
            rack.TempRise = rise;
            rack.LiquidPercent = liquidPercent;
            rack.Airflow = ServerAirflow(heat, liquidPercent, rise, RhoCp);
        }
        /// <summary>
        /// One slot gives "U5"; several give "U5–U8".
        /// </summary>
        public static string SlotText(int bottom, int top) => bottom == top ? "U" + bottom : "U" + bottom + "–U" + top;
        public static string Describe(RackDevice device) => (device.Kind == RackDeviceKind.Server ? device.Name :
            device.Kind == RackDeviceKind.Blank ? "A blanking panel" : "An open gap") + " (" + SlotText(device.Bottom, device.Top) + ")";

        // Whether the slots U bottom to top can take a device - free, and on the rack.
        // ignore is the device being moved or resized, whose own slots may overlap themselves.
        public static string CanPlace(RackColumn rack, int bottom, int height, RackDevice ignore = null)
        {
            // Checked before the range so a zero or negative height never produces a top below
            // bottom.
            if (height < 1) return "A device is at least 1U high.";
            // Bottom 5 and height 2 give top 6; both ends are inclusive.
            int top = bottom + height - 1;
            if (bottom < 1 || top > rack.Slots) return rack.Name + " has slots U1–U" + rack.Slots + ".";

            // Only the first device in the way is reported.
            RackDevice inTheWay = rack.Devices.FirstOrDefault(d => d != ignore && d.Overlaps(bottom, top));
            if (inTheWay != null) return Describe(inTheWay) + " is in the way in " + rack.Name + ".";
            return "";
        }

        // The runs of free slots in a rack, bottom slot first.
        public static List<(int Bottom, int Height)> FreeRuns(RackColumn rack)
        {
            List<(int, int)> runs = new List<(int, int)>();
            int start = 0;
            // Runs one past the last slot so that this sentinel position is never free and closes
            // a run that reaches the top. With 4 slots and a device only at U2, the result is
            // (1,1) and (3,2).
            for (int u = 1; u <= rack.Slots + 1; u++)
            {
                // A slot counts as free where At returns null.
                bool isFree = u <= rack.Slots && rack.At(u) == null;
                if (isFree && start == 0) start = u;
                else if (!isFree && start != 0) { runs.Add((start, u - start)); start = 0; }
            }
            return runs;
        }

        // The next free default name for a server, in a rack - or in all the given
        // racks, when one is added to every rack; rack_3 if rack_0…2 are taken.
        public static string NextName(RackColumn rack, string prefix) => NextName(new[] { rack }, prefix);
        /// <summary>
        /// Counts up from 0 until no device in any of the racks has the name, compared without
        /// case. Blanks and gaps count if they bear the name. It never gives up, and it walks racks
        /// and devices again for each number tried.
        /// </summary>
        public static string NextName(IEnumerable<RackColumn> racks, string prefix)
        {
            for (int number = 0; ; number++)
            {
                string name = prefix + "_" + number;
                if (!racks.Any(r => r.Devices.Any(d => string.Equals(d.Name, name, StringComparison.OrdinalIgnoreCase)))) return name;
            }
        }

        // Two devices of the same rack cannot share a name; the device being edited
        // may keep its own.
        public static string CheckServerName(RackColumn rack, string name, RackDevice device)
        {
            // Names made only of spaces and underscores, such as "__", count as empty. Comparison
            // with other names uses the name untrimmed.
            if ((name ?? "").Trim().Trim('_').Length == 0) return "A server needs a name.";
            // A null device, as passed when adding, matches nothing, so any device with the name
            // is a clash.
            if (rack.Devices.Any(d => d != device && string.Equals(d.Name, name, StringComparison.OrdinalIgnoreCase))) return "“" + name + "” is already the name of another device in " + rack.Name + ".";
            return "";
        }

        // Another rack of the row may not already bear the name; the rack being edited
        // may keep its own.
        public string CheckRackName(string name, RackColumn rack)
        {
            // Same rule as CheckServerName, applied across the row's racks instead of a rack's
            // devices.
            if ((name ?? "").Trim().Trim('_').Length == 0) return "A rack needs a name.";
            if (Racks.Any(r => r != rack && string.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase)))
                return "“" + name + "” is already the name of another rack in this row.";
            return "";
        }

        // Places the template on every one of the racks, or on none: nothing is added
        // to any rack if it does not fit in them all.
        public string AddToRacks(IList<RackColumn> racks, int bottom, int height, RackDevice template, out List<RackDevice> added)
        {
            // Set first so a caller gets an empty list, not null, when a rack refuses.
            added = new List<RackDevice>();
            // Validation pass: the first refusal is returned before any rack is touched.
            foreach (RackColumn rack in racks)
            {
                string problem = CanPlace(rack, bottom, height);
                if (problem.Length == 0 && template.Kind == RackDeviceKind.Server) problem = CheckServerName(rack, template.Name, null);
                if (problem.Length != 0) return problem;
            }
            foreach (RackColumn rack in racks)
            {
                // A null Source marks the device as new, so Changes lists it under Added rather
                // than matching it to a loaded device.
                RackDevice device = template.Clone();
                device.Source = null;
                device.Bottom = bottom;
                device.Height = height;
                // Servers get their airflow recomputed with this row's RhoCp; other kinds lose any
                // name the template carried.
                if (device.Kind == RackDeviceKind.Server)
                    SetServerValues(device, device.HeatLoad, device.TempRise, device.LiquidPercent);
                else device.Name = "";
                rack.Devices.Add(device);
                added.Add(device);
            }
            return "";
        }

        public static void Remove(RackColumn rack, RackDevice device)
        {
            rack.Devices.Remove(device);
        }

        /// <summary>
        /// On failure, moved is still the original device.
        /// </summary>
        public static string Move(RackColumn from, RackDevice device, RackColumn to, int bottom, out RackDevice moved)
        {
            moved = device;
            // Within one rack the device ignores itself, so a shift that overlaps its old slots is
            // allowed.
            string problem = CanPlace(to, bottom, device.Height, from == to ? device : null);
            if (problem.Length == 0 && from != to && device.Kind == RackDeviceKind.Server) problem = CheckServerName(to, device.Name, null);
            if (problem.Length != 0) return problem;

            if (from == to)
            {
                // Same rack: the device object stays and only its bottom changes.
                device.Bottom = bottom;
                return "";
            }

            // Across racks the device is replaced by a clone with no Source, so Changes sees it as
            // added in the target rack. CopyOf points at the source of the device it came from, or
            // passes an earlier CopyOf through.
            moved = device.Clone();
            moved.Source = null;
            moved.CopyOf = device.Source ?? device.CopyOf;
            moved.Bottom = bottom;
            from.Devices.Remove(device);
            to.Devices.Add(moved);
            return "";
        }

        // A selection moved by a step, got as copies: nothing moves unless all of it
        // fits where it is going - in its rack or the next along, at its heights, on
        // empty slots, without meeting another device left behind, and without taking
        // a device's name in a rack it is going to.
        public string MoveGroup(IList<(RackColumn From, RackDevice Device)> items, int rackShift, int slotShift, out List<(RackColumn Rack, RackDevice Device)> moved)
        {
            moved = new List<(RackColumn, RackDevice)>();
            // Everything is checked first, so a refused group leaves every rack as it was and
            // moved empty.
            string problem = CheckMoveGroup(items, rackShift, slotShift);
            if (problem.Length != 0) return problem;

            foreach ((RackColumn from, RackDevice device) in items)
            {
                // Safe to index here only because CheckMoveGroup already rejected shifts that
                // leave the row.
                RackColumn to = Racks[Racks.IndexOf(from) + rackShift];
                RackDevice copy = device;
                if (to != from)
                {
                    copy = device.Clone();
                    copy.Source = null;
                    copy.CopyOf = device.Source ?? device.CopyOf;
                    from.Devices.Remove(device);
                    to.Devices.Add(copy);
                }
                // Set on both paths; the clone starts with the old bottom, so the shift is added
                // once in either case.
                copy.Bottom = device.Bottom + slotShift;
                moved.Add((to, copy));
            }
            return "";
        }

        public string CheckMoveGroup(IList<(RackColumn From, RackDevice Device)> items, int rackShift, int slotShift)
        {
            // Every moving device is left out of the collision and name checks, so members may
            // take slots or names that other members are vacating.
            HashSet<RackDevice> moving = new HashSet<RackDevice>(items.Select(i => i.Device));
            foreach ((RackColumn from, RackDevice device) in items)
            {
                int to = Racks.IndexOf(from) + rackShift;
                // A shift past either end of the row is refused, naming the side.
                if (to < 0 || to >= Racks.Count) return "There is no rack " + (rackShift < 0 ? "before " : "after ") + from.Name + ".";
                RackColumn target = Racks[to];
                int bottom = device.Bottom + slotShift, top = bottom + device.Height - 1;
                if (bottom < 1 || top > target.Slots) return target.Name + " has slots U1–U" + target.Slots + ".";

                RackDevice inTheWay = target.Devices.FirstOrDefault(d => !moving.Contains(d) && d.Overlaps(bottom, top));
                if (inTheWay != null) return Describe(inTheWay) + " is in the way in " + target.Name + ".";

                // The name check applies only to servers changing rack; within a rack their names
                // already coexist.
                if (target != from && device.Kind == RackDeviceKind.Server && target.Devices.Any(d => !moving.Contains(d) && string.Equals(d.Name, device.Name, StringComparison.OrdinalIgnoreCase)))
                    return "“" + device.Name + "” is already the name of another device in " + target.Name + ".";
            }
            return "";
        }

        /// <summary>
        /// The bottom stays fixed, so the device grows or shrinks at its top; on failure the height
        /// is unchanged.
        /// </summary>
        public static string Resize(RackColumn rack, RackDevice device, int height)
        {
            string problem = CanPlace(rack, device.Bottom, height, device);
            if (problem.Length == 0) device.Height = height;
            return problem;
        }

        public List<string> Problems()
        {
            List<string> problems = new List<string>();
            foreach (RackColumn rack in Racks)
                for (int i = 0; i < rack.Devices.Count; i++)
                {
                    RackDevice a = rack.Devices[i];
                    if (a.Bottom < 1 || a.Top > rack.Slots)
                        problems.Add(Describe(a) + " is outside " + rack.Name + ", which has slots U1–U" + rack.Slots + ".");
                    // Each pair is tested once, since j starts after i, so a clash is reported
                    // once, not twice.
                    for (int j = i + 1; j < rack.Devices.Count; j++)
                    {
                        RackDevice b = rack.Devices[j];
                        if (b.Overlaps(a.Bottom, a.Top))
                            problems.Add(Describe(a) + " and " + Describe(b) + " share slots in " + rack.Name + ".");
                    }
                }
            return problems;
        }

        public static bool HasProblem(RackColumn rack, RackDevice device)
        {
            // The same checks as Problems, for a single device, without building messages.
            if (device.Bottom < 1 || device.Top > rack.Slots) return true;
            return rack.Devices.Any(d => d != device && d.Overlaps(device.Bottom, device.Top));
        }

        public string CheckRow()
        {
            List<string> problems = Problems();
            // With three problems this reports the first one followed by " (and 2 more)".
            if (problems.Count > 0) return problems[0] + (problems.Count > 1 ? " (and " + (problems.Count - 1) + " more)" : "");
            // An empty row passes; only a row whose racks all have zero heat is refused.
            if (Racks.Count > 0 && Racks.All(r => Heat(r) == 0)) return "Every rack in this row has zero heat load. Add a server, or give a rack a heat load.";
            return "";
        }

        public bool Changed() => Changes().Count > 0;

        // What changed in each rack against what was last loaded: devices removed,
        // kept with changes, or added, and the free runs to fill. Matched by
        // source, so a moved or resized server is still one server.
        public List<RackChange> Changes()
        {
            List<RackChange> changes = new List<RackChange>();
            for (int r = 0; r < Racks.Count; r++)
            {
                RackColumn rack = Racks[r];
                // Racks past the end of the snapshot have no counterpart and are marked changed in
                // full.
                RackColumn loaded = r < m_loaded.Count ? m_loaded[r] : null;
                RackChange change = new RackChange { Rack = rack };
                change.RackChanged = loaded == null || rack.Name != loaded.Name || rack.HeatLoad != loaded.HeatLoad || rack.TempRise != loaded.TempRise || rack.LiquidPercent != loaded.LiquidPercent || !(rack.Airflow == loaded.Airflow);
                List<RackDevice> before = loaded?.Devices ?? new List<RackDevice>();
                foreach (RackDevice old in before)
                    if (!rack.Devices.Any(d => d.Source != null && d.Source == old.Source)) change.Removed.Add(old.Source);
                foreach (RackDevice device in rack.Devices)
                    if (device.Source == null) change.Added.Add(device);
                    else
                    {
                        RackDevice old = before.FirstOrDefault(d => d.Source == device.Source);
                        // A device whose source matches is reported only if some compared field
                        // differs; same does not compare Source.
                        if (old == null || !same(old, device)) change.Kept.Add(device);
                    }
                // Unchanged racks are left out entirely, so Changes().Count > 0 is what Changed
                // reports.
                if (change.RackChanged || change.Removed.Count > 0 || change.Kept.Count > 0 || change.Added.Count > 0)
                {
                    // The free runs become blanking panels to fill gaps; an empty rack gets none.
                    if (rack.Devices.Count > 0)
                        foreach ((int bottom, int height) in FreeRuns(rack))
                            change.Fills.Add(new RackDevice { Kind = RackDeviceKind.Blank, Bottom = bottom, Height = height });
                    changes.Add(change);
                }
            }
            return changes;
        }

        /// <summary>
        /// Gives the device centre relative to the rack centre, in the units of uHeight. With
        /// uHeight 1, 42 slots, bottom 1 and height 2: 0 + 1 − 21 = −20.
        /// </summary>
        public static double OffsetY(int bottom, int height, int slots, double uHeight) => uHeight * (bottom - 1) + 0.5 * height * uHeight - 0.5 * slots * uHeight;
        /// <summary>
        /// Inverse of OffsetY, rounded to the nearest slot: −20 + 21 − 1 = 0, then + 1 gives bottom
        /// 1 again.
        /// </summary>
        public static int BottomFromOffset(double y, int height, int slots, double uHeight) => (int)Math.Round(y / uHeight + 0.5 * slots - 0.5 * height) + 1;
        /// <summary>
        /// Rounded to the nearest whole slot and never below 1: 2.0 / 0.05 gives 40.
        /// </summary>
        public static int SlotsFor(double meters, double uHeight) => Math.Max(1, (int)Math.Round(meters / uHeight));

        /// <summary>
        /// Every field an edit can change, including Color, so a recolour alone still counts as a
        /// change.
        /// </summary>
        private static bool same(RackDevice a, RackDevice b) => a.Name == b.Name && a.Bottom == b.Bottom && a.Height == b.Height && a.HeatLoad == b.HeatLoad
            && a.TempRise == b.TempRise && a.LiquidPercent == b.LiquidPercent && a.Airflow == b.Airflow && a.Color == b.Color;

        private static RackColumn cloneColumn(RackColumn rack) => new RackColumn
        {
            Name = rack.Name, Slots = rack.Slots, HeatLoad = rack.HeatLoad, TempRise = rack.TempRise, LiquidPercent = rack.LiquidPercent, Airflow = rack.Airflow,
            Devices = rack.Devices.Select(d => d.Clone()).ToList(), Source = rack.Source
        };
    }
}
