using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using Microsoft.VisualBasic.FileIO;

namespace Welvoro.CoolSim.Utility
{
    /// <summary>
    /// A file of rack heat loads, read for <see cref="CSVImporter"/>.
    /// </summary>
    /// <remarks>
    /// One line is one rack or row: its name, then its heat load:
    ///
    /// <code>
    /// RackName,HeatLoadKW
    /// Row A,4.5
    /// A-07,12
    /// </code>
    ///
    /// Heat load is in kilowatts. Lines the file gets wrong are left out and
    /// named in the report from the importer.
    /// </remarks>
    public sealed class HeatLoadCsv
    {
        public const double MinimumWatts = 1.0;

        /// <summary>
        /// A heat load as typed, in kilowatts. In watts it is at least
        /// <see cref="MinimumWatts"/>.
        /// </summary>
        public sealed class Load
        {
            public string Name;
            public double Kilowatts;
            public double Watts { get { return Math.Max(Kilowatts * 1000, MinimumWatts); } }
        }

        public List<Load> Loads { get; private set; }

        /// <summary>A line named no rack, or had no heat load after it.</summary>
        public List<string> Blank { get; private set; }

        /// <summary>A heat load that was not a number, or was negative.</summary>
        public List<string> Unreadable { get; private set; }

        /// <summary>Named twice; the first line is the one used.</summary>
        public List<string> Repeated { get; private set; }

        public HeatLoadCsv()
        {
            Loads = new List<Load>();
            Blank = new List<string>();
            Unreadable = new List<string>();
            Repeated = new List<string>();
        }

        public static HeatLoadCsv Read(TextReader reader)
        {
            var file = new HeatLoadCsv();
            var seen = new HashSet<string>(System.StringComparer.OrdinalIgnoreCase);

            bool first = true;
            int line = 0;
            string text;
            while ((text = reader.ReadLine()) != null)
            {
                line++;
                string row = text.Trim().TrimStart('\uFEFF');
                if (row.Length == 0 || row.StartsWith("#", System.StringComparison.Ordinal)) continue;

                string[] fields = split(row);
                string name = fields.Length > 0 ? fields[0].Trim() : string.Empty;
                string typed = fields.Length > 1 ? fields[1].Trim() : string.Empty;

                double kilowatts;
                bool parsed = tryNumber(typed, out kilowatts);

                // The first line is taken as a header only when its heat load
                // does not parse.
                if (first)
                {
                    first = false;
                    if (!parsed) continue;
                }

                if (name.Length == 0)
                {
                    if (typed.Length > 0) file.Unreadable.Add("line " + line + ": no rack name");
                    continue;
                }
                if (typed.Length == 0) { file.Blank.Add(name); continue; }
                if (!parsed) { file.Unreadable.Add("line " + line + ", " + name + ": “" + typed + "” is not a number"); continue; }
                if (kilowatts < 0) { file.Unreadable.Add("line " + line + ", " + name + ": a heat load can't be negative"); continue; }

                if (!seen.Add(name)) { file.Repeated.Add(name); continue; }

                file.Loads.Add(new Load { Name = name, Kilowatts = kilowatts });
            }
            return file;
        }

        private static bool tryNumber(string text, out double value)
        {
            return double.TryParse(text,
                    NumberStyles.AllowLeadingWhite | NumberStyles.AllowTrailingWhite |
                    NumberStyles.AllowLeadingSign | NumberStyles.AllowDecimalPoint |
                    NumberStyles.AllowThousands | NumberStyles.AllowExponent,
                    CultureInfo.InvariantCulture, out value) &&
                !double.IsNaN(value) && !double.IsInfinity(value);
        }

        /// <summary>
        /// Splits a line on commas, reading quoted fields as one; a line that
        /// cannot be read that way is split on commas alone.
        /// </summary>
        private static string[] split(string line)
        {
            using (var parser = new TextFieldParser(new StringReader(line)))
            {
                parser.SetDelimiters(",");
                parser.HasFieldsEnclosedInQuotes = true;
                try
                {
                    return parser.ReadFields() ?? new string[0];
                }
                catch (MalformedLineException)
                {
                    return line.Split(',');
                }
            }
        }

        /// <summary>What the import made of the file, and what it did not.</summary>
        public sealed class Outcome
        {
            /// <summary>How many names each shows before grouping the rest.</summary>
            private const int Listed = 8;

            public int Racks;
            public int Rows;
            public int Zero;
            public bool NoRacksInModel;

            public List<string> Switched { get; private set; }
            public List<string> Missing { get; private set; }
            public List<string> Shared { get; private set; }
            public List<string> ServerBuilt { get; private set; }
            public List<string> ByTemperatureRise { get; private set; }

            public Outcome()
            {
                Switched = new List<string>();
                Missing = new List<string>();
                Shared = new List<string>();
                ServerBuilt = new List<string>();
                ByTemperatureRise = new List<string>();
            }

            /// <summary>True when racks were set and nothing in the file was left out.</summary>
            public bool AllSet(HeatLoadCsv file)
            {
                return Racks > 0 &&
                    Missing.Count + Shared.Count + ServerBuilt.Count + ByTemperatureRise.Count +
                    file.Blank.Count + file.Unreadable.Count + file.Repeated.Count == 0;
            }

            /// <summary>
            /// What the dialog says once the import has happened.
            /// </summary>
            public string Message(HeatLoadCsv file)
            {
                var lines = new List<string>();

                if (NoRacksInModel)
                {
                    lines.Add("This model has no racks");
                    lines.Add("Add rack rows first, then import their heat loads.");
                    return string.Join("\n", lines);
                }
                if (file.Loads.Count + file.Blank.Count + file.Unreadable.Count == 0)
                {
                    lines.Add("The file lists no heat loads");
                    lines.Add("Each line needs a rack or rack row name, then its heat load per rack in kW, such as:\nRow A,4.5\nA-07,12");
                    return string.Join("\n", lines);
                }

                if (Racks == 0)
                    lines.Add("No heat loads were set");
                else
                {
                    lines.Add("Heat loads set on " + count(Racks, "rack") + " in " + count(Rows, "row"));
                    lines.Add("Each rack's airflow was updated to match its heat load.");
                    if (Zero > 0) lines.Add(count(Zero, "rack") + " listed at 0 kW " + (Zero == 1 ? "carries" : "carry") + " 1 W, the least a rack can.");
                    if (Switched.Count > 0)
                        lines.Add(names(Switched) + (Switched.Count == 1 ? " now sets its racks" : " now set their racks") + " one by one, so each rack keeps its own heat load.");
                }

                var reasons = new List<string>();
                reason(reasons, "Not in this model", Missing);
                reason(reasons, "More than one rack or row has this name", Shared);
                reason(reasons, "No heat load given", file.Blank);
                reason(reasons, "Heat load comes from its servers in Rack Builder", ServerBuilt);
                reason(reasons, "Row set by temperature rise, not heat load", ByTemperatureRise);
                reason(reasons, "Listed again; the first line was used", file.Repeated);
                reason(reasons, "Could not read", file.Unreadable);

                if (reasons.Count > 0)
                {
                    lines.Add(string.Empty);
                    lines.Add("Not changed:");
                    lines.AddRange(reasons);
                    if (Shared.Count > 0)
                    {
                        lines.Add(string.Empty);
                        lines.Add("To set a rack by its name, give it a name no other rack has.");
                    }
                }
                return string.Join("\n", lines);
            }

            private static void reason(List<string> lines, string why, List<string> what)
            {
                if (what.Count > 0)
                    lines.Add("• " + why + " (" + what.Count + "): " + names(what));
            }

            private static string names(List<string> what)
            {
                string first = string.Join(", ", what.GetRange(0, System.Math.Min(what.Count, Listed)));
                return what.Count <= Listed ? first : first + " and " + (what.Count - Listed) + " more";
            }

            private static string count(int n, string noun)
            {
                return n + " " + noun + (n == 1 ? string.Empty : "s");
            }
        }
    }
}
