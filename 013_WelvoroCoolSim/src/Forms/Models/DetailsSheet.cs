using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text.RegularExpressions;
using Welvoro.CoolSim.Forms.Views;

namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// One editable column of a detail sheet.
    /// </summary>
    public sealed class DetailsColumn
    {
        /// <summary>The property key of the column.</summary>
        public string Key = "";

        /// <summary>The column header the grid shows.</summary>
        public string Label = "";

        /// <summary>The unit shown beside the value ("" for none).</summary>
        public string Unit = "";

        /// <summary>
        /// The value is parsed and checked as a number; false for a text column.
        /// </summary>
        public bool Numeric;

        /// <summary>A number the engine derives. Never edited.</summary>
        public bool Computed;

        /// <summary>
        /// Name, GUID and the like.
        /// </summary>
        public bool Frozen;

        /// <summary>The dimension the unit system converts ("Length", "Temperature", ...). Empty for a text column.</summary>
        public string Quantity;

        /// <summary>
        /// Lower bound in the units shown; null means no lower bound. Checked before Max and before
        /// the floor.
        /// </summary>
        public double? Min;
        /// <summary>
        /// True makes Min itself invalid: with Min 0, the value 0 is refused and 0.001 passes.
        /// </summary>
        public bool MinExclusive;
        /// <summary>
        /// Upper bound, inclusive; null means no upper bound.
        /// </summary>
        public double? Max;

        /// <summary>
        /// Below this the value is raised to FloorTo and the user is told.
        /// </summary>
        public double? FloorBelow;

        /// <summary>
        /// Only read when FloorBelow has a value. With FloorBelow 0.1 and FloorTo 0.1, a typed 0.05
        /// is committed as 0.1 with a note.
        /// </summary>
        public double FloorTo;
    }

    /// <summary>
    /// One cell. Editable is derived: a cell that does not apply, or that is locked, is drawn as a value but is not an editor, and says why.
    /// </summary>
    public sealed class DetailsCell
    {
        /// <summary>What the grid displays.</summary>
        public string Text = "";

        /// <summary>The value, null for a text column or a cell that could not be read.</summary>
        public double? Value;

        /// <summary>
        /// False when the column has no meaning for this object; such a cell is also left out of
        /// sorting and goes last.
        /// </summary>
        public bool Applies = true;
        /// <summary>
        /// Set with Applies still true for a value that exists but may not be changed here.
        /// </summary>
        public bool ReadOnly;

        /// <summary>Why the cell is drawn but not an editor.</summary>
        public string Why = "";

        /// <summary>
        /// Both flags count: NotApplicable sets both, Locked sets only ReadOnly, so either makes
        /// the cell not an editor.
        /// </summary>
        public bool Editable { get { return Applies && !ReadOnly; } }

        public static DetailsCell Number(double value, string text) { return new DetailsCell { Value = value, Text = text }; }
        public static DetailsCell Label(string text) { return new DetailsCell { Text = text }; }
        public static DetailsCell NotApplicable(string why) { return new DetailsCell { Applies = false, ReadOnly = true, Why = why }; }

        /// <summary>
        /// Changes this cell in place and returns it so it can be chained after Number or Label.
        /// </summary>
        public DetailsCell Locked(string why) { ReadOnly = true; Why = why; return this; }
        /// <summary>
        /// Shallow copy; every field is a value type or an immutable string, so the copy can be
        /// edited without touching the original.
        /// </summary>
        public DetailsCell Clone() { return (DetailsCell)MemberwiseClone(); }
    }

    /// <summary>One object. Cells are addressed by the Column's Key.</summary>
    public sealed class DetailsRow
    {
        /// <summary>The stable identity, never an index into Cells.</summary>
        public string Guid = "";

        /// <summary>
        /// Returns null, not an exception, for a key the row has no cell for; callers such as Sort
        /// treat null as "cannot place".
        /// </summary>
        public DetailsCell this[string key]
        {
            get
            {
                DetailsCell cell;
                Cells.TryGetValue(key, out cell);
                return cell;
            }
            set { Cells[key] = value; }
        }

        /// <summary>
        /// Keyed by DetailsColumn.Key. A row may lack keys that other rows have.
        /// </summary>
        public Dictionary<string, DetailsCell> Cells = new Dictionary<string, DetailsCell>();
    }

    /// <summary>A change to one cell, in the units shown, ready to be checked.</summary>
    public sealed class DetailsEdit
    {
        /// <summary>
        /// Identifies the row by DetailsRow.Guid, so the edit still finds its row after a sort
        /// reorders Rows.
        /// </summary>
        public string Guid;
        public string Key;
        /// <summary>
        /// Raw text as typed, unit included or not; DetailsRules.Check turns it into a value.
        /// </summary>
        public string Text;

        public DetailsEdit(string guid, string key, string text) { Guid = guid; Key = key; Text = text; }
    }

    /// <summary>What a check decided: the value to commit, or the sentence to show.</summary>
    public sealed class DetailsCheck
    {
        /// <summary>
        /// When false, Value is meaningless and Problem holds the message.
        /// </summary>
        public bool Ok;
        public double Value;
        public string Problem = "";

        /// <summary>Set when a value was accepted but altered (the FloorBelow clamp).</summary>
        public string Note = "";
    }

    /// <summary>
    /// Pure data for one object's detail sheet.
    /// </summary>
    public sealed class DetailsSheet
    {
        /// <summary>The column every sheet has: the name.</summary>
        public const string NameKey = "Name";

        /// <summary>
        /// Heading, intro and link text are shown by the view; this model only carries them.
        /// </summary>
        public string Kind = "";
        public string Heading = "";
        public string Intro = "";
        public string LinkLabel = "";

        public List<DetailsColumn> Columns = new List<DetailsColumn>();
        public List<DetailsRow> Rows = new List<DetailsRow>();

        public bool SortAscending = true;
        /// <summary>
        /// Null until Sort first succeeds; an unknown key leaves both sort fields as they were.
        /// </summary>
        public string SortKey;

        /// <summary>Every cell is read-only.</summary>
        public bool ReadOnly;

        /// <summary>
        /// First match, or null; keys are expected to be unique but nothing here enforces it.
        /// </summary>
        public DetailsColumn Column(string key) { return Columns.FirstOrDefault(c => c.Key == key); }
        public DetailsRow Row(string guid) { return Rows.FirstOrDefault(r => r.Guid == guid); }

        /// <summary>
        /// Sorts the rows by a column, ascending or not. Rows the sort cannot place keep their
        /// relative order and go last.
        /// </summary>
        public void Sort(string key, bool ascending)
        {
            // An unknown key leaves Rows and the sort state untouched.
            var col = Column(key);
            if (col == null) return;
            SortKey = key;
            SortAscending = ascending;

            // Missing, not-applicable and, in a numeric column, valueless cells are split off
            // first, so Compare never sees a null Value.
            var placed = Rows.Where(r => sortable(r[key], col.Numeric)).ToList();
            // Kept in their current order and always placed last, ascending or descending.
            var rest = Rows.Where(r => !sortable(r[key], col.Numeric)).ToList();

            var cmp = Comparer<DetailsCell>.Create((a, b) => Compare(a, b, col.Numeric));
            var ordered = ascending
                ? placed.OrderBy(r => r[key], cmp)
                : placed.OrderByDescending(r => r[key], cmp);
            // Rows is replaced by a new list, so any reference held to the old list keeps the old
            // order.
            Rows = ordered.Concat(rest).ToList();
        }

        /// <summary>
        /// A text cell with an empty Text still counts as sortable; only a numeric column needs a
        /// Value.
        /// </summary>
        static bool sortable(DetailsCell cell, bool numeric)
        {
            if (cell == null || !cell.Applies) return false;
            return numeric ? cell.Value.HasValue : true;
        }

        /// <summary>
        /// Numeric compare for a numeric column, natural compare for a text one, so "Branch 2" sorts before "Branch 10".
        /// </summary>
        public static int Compare(DetailsCell a, DetailsCell b, bool numeric)
        {
            // Relies on Sort having filtered out null Values; calling this directly with one
            // throws.
            if (numeric)
                return a.Value.Value.CompareTo(b.Value.Value);
            return Outline.NaturalCompare(a.Text, b.Text);
        }
    }

    /// <summary>
    /// The edits waiting on Apply. Keyed by guid and key.
    /// </summary>
    public sealed class DetailsChanges
    {
        /// <summary>
        /// Counts distinct (guid, key) pairs; editing one cell twice still counts as one.
        /// </summary>
        public int Count { get { return m_pending.Count; } }
        /// <summary>
        /// Guids in the order their first pending edit was made, each once.
        /// </summary>
        public IEnumerable<string> RowGuids { get { return m_order.Select(k => k.Item1).Distinct(); } }

        /// <summary>
        /// Guid and key compare ordinally as a tuple; keys differing only in case count as
        /// different cells.
        /// </summary>
        public bool IsPending(string guid, string key) { return m_pending.ContainsKey((guid, key)); }

        public DetailsCell Get(string guid, string key)
        {
            DetailsCell cell;
            m_pending.TryGetValue((guid, key), out cell);
            return cell;
        }

        /// <summary>Every pending cell, in the order it was made.</summary>
        public IEnumerable<(string Guid, string Key, DetailsCell Cell)> All()
        {
            // m_order and m_pending always hold the same keys, so the lookup cannot miss.
            foreach (var k in m_order)
                yield return (k.Item1, k.Item2, m_pending[k]);
        }

        /// <summary>
        /// Records the edit, or removes a recorded one that the engineer typed back to its original reading, which is not a change to write.
        /// Returns whether the cell still differs.
        /// </summary>
        public bool Set(string guid, string key, DetailsCell original, DetailsCell edited)
        {
            // An edit back to the original drops the record and also its place in the order; a
            // later change is added again at the end.
            var k = (guid, key);
            if (Same(original, edited))
            {
                if (m_pending.Remove(k))
                    m_order.Remove(k);
                return false;
            }
            // A repeat edit keeps its first position and only replaces the cell.
            if (!m_pending.ContainsKey(k))
                m_order.Add(k);
            // Keeps the given instance, not a copy; later changes to it show here.
            m_pending[k] = edited;
            return true;
        }

        /// <summary>
        /// Does nothing for a cell with no pending edit.
        /// </summary>
        public void Remove(string guid, string key)
        {
            var k = (guid, key);
            if (m_pending.Remove(k))
                m_order.Remove(k);
        }

        public void Clear() { m_pending.Clear(); m_order.Clear(); }

        /// <summary>
        /// Holds the latest edit per cell; m_order holds the same keys in the order of first edit.
        /// </summary>
        readonly Dictionary<(string, string), DetailsCell> m_pending = new Dictionary<(string, string), DetailsCell>();
        readonly List<(string, string)> m_order = new List<(string, string)>();

        /// <summary>
        /// Numeric cells compare by value, so "26.5" over "26.5" is not an edit. A text cell compares by text.
        /// </summary>
        public static bool Same(DetailsCell original, DetailsCell edited)
        {
            // Both cells must carry a value; a numeric cell compared with a text cell falls
            // through to text.
            if (original.Value.HasValue && edited.Value.HasValue)
            {
                double typed;
                // The original's displayed text is parsed as well, because it may be rounded. If
                // the text shows 26.5 but the stored value is 26.4999, typing 26.5 matches the
                // text reading and is not an edit.
                double was = DetailsRules.TryParseNumber(original.Text, "", out typed) ? typed : original.Value.Value;
                return edited.Value.Value == was || edited.Value.Value == original.Value.Value;
            }
            // Leading and trailing spaces never make an edit; case does.
            return string.Equals((original.Text ?? "").Trim(), (edited.Text ?? "").Trim(), StringComparison.Ordinal);
        }
    }

    /// <summary>
    /// The pure rules of the detail sheets: no engine, no files, no grid.
    /// </summary>
    public static class DetailsRules
    {
        /// <summary>A number the engineer typed, with or without the unit, in either culture ("26.5 °C", "26.5"). False for anything else.</summary>
        public static bool TryParseNumber(string text, string unit, out double value)
        {
            // Set to 0 on every false return.
            value = 0;
            if (text == null) return false;
            string t = text.Trim();
            // The unit is removed only when it ends the text, ignoring case, and spaces before it
            // go too: "26.5 °C" with unit "°C" parses as 26.5.
            if (!string.IsNullOrEmpty(unit) && t.EndsWith(unit, StringComparison.OrdinalIgnoreCase))
                t = t.Substring(0, t.Length - unit.Length).TrimEnd();
            if (t.Length == 0) return false;
            // Invariant culture first, so "26.5" reads the same on every machine. Current culture
            // is the fallback, so "26,5" works where the comma is the decimal mark. Under
            // invariant culture a comma is a group separator and "1,5" reads as 15, so the
            // fallback never sees it.
            if (!double.TryParse(t, NumberStyles.Float, CultureInfo.InvariantCulture, out value)
                && !double.TryParse(t, NumberStyles.Float, CultureInfo.CurrentCulture, out value))
                return false;
            // double.TryParse accepts "NaN" and "Infinity", so they are refused here.
            if (double.IsNaN(value) || double.IsInfinity(value)) return false;
            return true;
        }

        /// <summary>
        /// One cell, against its column, in the units shown. A number below the floor is accepted, raised to it, and reported so the user is told.
        /// </summary>
        public static DetailsCheck Check(DetailsColumn column, string text)
        {
            // Each failure returns at once with Ok false. The order is parse, Min, Max, then
            // floor, so only the first problem is reported.
            var check = new DetailsCheck();
            double value;
            if (!TryParseNumber(text, column.Unit, out value))
            {
                check.Problem = column.Label + ": “" + (text ?? "").Trim() + "” is not a number.";
                return check;
            }
            if (column.Min.HasValue && (column.MinExclusive ? value <= column.Min.Value : value < column.Min.Value))
            {
                // Example: Label "Flow", Min 0 exclusive, Unit "l/s" gives "Flow must be above 0
                // l/s."
                check.Problem = column.Label + " must be " + (column.MinExclusive ? "above " : "at least ") + Format(column.Min.Value) + unitSuffix(column) + ".";
                return check;
            }
            if (column.Max.HasValue && value > column.Max.Value)
            {
                check.Problem = column.Label + " must be at most " + Format(column.Max.Value) + unitSuffix(column) + ".";
                return check;
            }
            // The floor runs after the range check, so a value below Min is refused rather than
            // raised; only values between Min and FloorBelow are raised.
            if (column.FloorBelow.HasValue && value < column.FloorBelow.Value)
            {
                check.Note = column.Label + " " + Format(value) + " was raised to the minimum, " + Format(column.FloorTo) + unitSuffix(column) + ".";
                // Ok stays true; the caller must show Note, or the change of value goes unseen.
                value = column.FloorTo;
            }
            check.Ok = true;
            check.Value = value;
            return check;
        }

        /// <summary>
        /// A name: not empty, and not the name of another object unless it is the name already there. Comparison ignores case.
        /// </summary>
        public static string CheckName(string name, string current, IEnumerable<string> taken)
        {
            // The trimmed name is what gets checked. A null current counts as no current name.
            string n = (name ?? "").Trim();
            if (n.Length == 0) return "A name cannot be empty.";
            // Keeping the current name, or changing only its case, passes even when taken includes
            // it.
            if (!string.Equals(n, current, StringComparison.OrdinalIgnoreCase)
                && taken.Any(t => string.Equals(t, n, StringComparison.OrdinalIgnoreCase)))
                return "“" + n + "” is already the name of another object.";
            // An empty string means the name is accepted.
            return "";
        }

        /// <summary>How a number is written in a message: invariant culture.</summary>
        public static string Format(double value) { return value.ToString("G6", CultureInfo.InvariantCulture); }

        /// <summary>"F", "C" and "R" get a degree sign; powers of length units are written with superscripts ("W/m²K", "W/m³K"); null gives "".</summary>
        public static string UnitLabel(string units)
        {
            if (units == null) return "";
            switch (units)
            {
                // Only these exact single letters, case-sensitive; "K" and anything else keep
                // their letters.
                case "F": case "C": case "R": return "°" + units;
                // Example: "W/m2K" becomes "W/m²K". The lookarounds leave "mm2x" untouched in
                // "cmm2" and leave "m23" alone.
                default: return s_power.Replace(units, m => m.Groups[1].Value + (m.Groups[2].Value == "2" ? "²" : "³"));
            }
        }

        static string unitSuffix(DetailsColumn column)
        {
            // A percent sign is written tight to the number ("50%"); any other unit gets a space
            // before it.
            return string.IsNullOrEmpty(column.Unit) ? "" : (column.Unit == "%" ? "%" : " " + column.Unit);
        }

        /// <summary>
        /// Stated heat less the share the liquid portion carries, over the heat capacity of the air and the temperature rise.
        /// </summary>
        public static double RackAirflowPerRack(double heat, double percentToLiquid, double rhoCp, double rise)
        {
            // Example: heat 10000, 40 percent to liquid, rhoCp 1200, rise 10: (10000 - 4000) /
            // 12000 = 0.5. Rounded to six places. A zero rhoCp or rise gives infinity or NaN, not
            // an exception.
            return Math.Round((heat - heat / 100 * percentToLiquid) / (rhoCp * rise), 6);
        }

        /// <summary>Total heat over the heat capacity of the air and the temperature difference.</summary>
        public static double PduAirflow(double heat, double rhoCp, double deltaT)
        {
            // Not rounded, unlike RackAirflowPerRack. A zero product gives infinity or NaN.
            return heat / (rhoCp * deltaT);
        }

        /// <summary>
        /// Puts back every element of <paramref name="list"/> that belongs to <paramref name="desired"/>, at the positions it already occupies, in the order given.
        /// </summary>
        public static void ReorderSubset<T>(IList<T> list, IList<T> desired) where T : class
        {
            // Entries of desired missing from list, and duplicates, are dropped. Membership is by
            // Equals, and each Contains call scans the whole list.
            var members = desired.Where(list.Contains).Distinct().ToList();
            var positions = new List<int>();
            for (int i = 0; i < list.Count; i++)
                if (members.Contains(list[i])) positions.Add(i);
            // The set of slots is kept, so objects outside desired never move. Example: list
            // [A,x,B,C], desired [C,A] puts C and A in slots 0, 2 and 3: [C,x,A,C]. The bound
            // stops at the shorter count.
            for (int i = 0; i < positions.Count && i < members.Count; i++)
                list[positions[i]] = members[i];
        }

        /// <summary>
        /// Carries an order the user set when the objects change underneath it: rows gone from the list leave the order, rows added go on the end, and the order's members are the list's own.
        /// </summary>
        public static void SyncOrder<T>(IList<T> order, IList<T> current, Func<T, string> name) where T : class
        {
            // Identity is the name, compared ordinally; two items with one name count as the same
            // row.
            var now = new HashSet<string>(current.Select(name), StringComparer.Ordinal);
            // Runs backwards so RemoveAt does not shift entries not yet visited.
            for (int i = order.Count - 1; i >= 0; i--)
                if (!now.Contains(name(order[i]))) order.RemoveAt(i);
            foreach (T item in current)
            {
                int at = -1;
                for (int i = 0; i < order.Count; i++)
                    if (name(order[i]) == name(item)) { at = i; break; }
                // A matched entry is replaced by the current instance, so the order keeps its
                // positions but holds live objects.
                if (at < 0) order.Add(item); else order[at] = item;
            }
        }

        /// <summary>A length unit followed by a power (m2, m3), as in W/m2K and W/m3K.</summary>
        static readonly Regex s_power = new Regex(@"(?<![A-Za-z])(m|cm|mm|ft|in|yd)([23])(?![0-9])");
    }
}
