/*
 * Turns one catalog's fields and parts into what a chooser page shows: a column list, up to three
 * filters on non-numeric fields, a free-text search, a sort order and the text of each cell. The
 * constructor builds the columns, then the filters, then a lowercased search text for each part,
 * and finally counts the filter options. Choose and ClearFilters recount straight away; setting
 * Search or calling SortBy only changes state that Shown reads on its next call. Columns and
 * filters store field indices, and those indices must match both the field list and each part's
 * Values array. The static helpers turn catalog names, field names, units and numbers into display
 * text.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using Welvoro.Comm;

namespace Welvoro.CoolSim.Forms.Models
{
   /// <summary>
   /// One catalog reduced to what the chooser page needs: fields that can be offered at all, parts
   /// with the values they hold, the filters the catalog itself recommends, and the common grid,
   /// plus whatever is filtered, searched or sorted by at the moment.
   /// </summary>
   public sealed class LibraryList
   {
      /// <summary>
      /// Keys of known fields, compared with field keys after spaces are removed and case is
      /// ignored; Rank compares Maker and Model with column keys exactly instead.
      /// </summary>
      private const string Maker = "MakerName";
      private const string Model = "ModelName";
      private const string Group = "ModelGroupName";
      private readonly List<LibraryField> m_fields;
      private readonly List<LibraryPart> m_parts;
      private readonly CultureInfo m_culture;
      /// <summary>
      /// Indices of the maker and model fields, or -1 when the catalog lacks them; Value returns
      /// null for -1, so those parts read as blank.
      /// </summary>
      private readonly int m_maker, m_model;
      /// <summary>
      /// Lowercased search terms, rebuilt each time Search is set.
      /// </summary>
      private readonly List<string> m_search = new List<string>();
      /// <summary>
      /// Each part's name and all its cell texts in lowercase, joined by newlines and built once in
      /// the constructor. It holds displayed text, so a 12000 W value shown in a kW column is
      /// stored as "12", and searching for "12000" will not find it.
      /// </summary>
      private readonly Dictionary<LibraryPart, string> m_haystack = new Dictionary<LibraryPart, string>();
      private string m_searchText = string.Empty;

      /// <summary>Short names for known fields.</summary>
      private static readonly Dictionary<string, string> Short = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
      {
         {"MakerName", "Manufacturer"},
         {"ModelName", "Model"},
         {"ModelGroupName", "Group"},
         {"CoolingCapacity", "Cooling"},
         {"HeatLoad", "Heat load"},
         {"FlowRate", "Airflow"},
         {"FlowRatePerRack", "Airflow"},
         {"PercentOpenArea", "Open area"},
         {"Flow", "Discharge"},
         {"FlowType", "Airflow type"},
         {"SupplyTemperature", "Supply"},
         {"ThermostatTemperature", "Thermostat"},
         {"TemperatureDrop", "Temperature drop"},
         {"TemperatureRiseExpected", "Temperature rise"},
         {"Size", "Size"},
      };

      /// <summary>What people expect to find first, in the order they expect it.</summary>
      private static readonly string[] Key =
      {"ModelName", "MakerName", "ModelGroupName", "CoolingCapacity", "HeatLoad", "FlowRate", "FlowRatePerRack", "PercentOpenArea", "Flow", "FlowType", "Size"};

      private static readonly string[] Internal =
      {
         "GUID", "Name", "Type", "FullType", "CreationDate", "ModificationDate", "ModelRevision"
      };

      public string Catalog { get; }
      public List<LibraryColumn> Columns { get; } = new List<LibraryColumn>();
      public List<LibraryFacet> Facets { get; } = new List<LibraryFacet>();
      public IEnumerable<LibraryColumn> GridColumns => Columns.Where(c => c.InGrid);
      public int Count => m_parts.Count;
      public string SortKey { get; private set; }
      public bool Ascending { get; private set; } = true;

      public string Search
      {
         get { return m_searchText; }
         set
         {
            // Null is stored as empty. Terms are split on spaces, tabs and commas, and empty
            // pieces are dropped, so "  Down, 30kW" gives the terms "down" and "30kw".
            m_searchText = value ?? string.Empty;
            m_search.Clear();
            m_search.AddRange(m_searchText.Split(new char[] {' ', '\t', ','}, StringSplitOptions.RemoveEmptyEntries).Select(t => t.ToLowerInvariant()));
         }
      }

      public bool IsFiltered
      {
         get
         {
            // True whenever a term or a choice is set, even if it removes no parts.
            return m_search.Count > 0 || Facets.Any(f => f.Selected != null);
         }
      }

      /// <summary>
      /// The order of steps matters. BuildColumns needs m_model, BuildFacets needs m_maker, the
      /// search text needs the finished Columns, and Refresh needs the Facets. Fields and parts are
      /// copied into new lists, so later changes to the lists passed in do not reach this object.
      /// </summary>
      public LibraryList(string catalog, IList<LibraryField> fields, IList<LibraryPart> parts, IEnumerable<string> filters, CultureInfo culture)
      {
         Catalog = catalog ?? string.Empty;
         m_fields = fields.ToList();
         m_parts = parts.ToList();
         m_culture = culture ?? CultureInfo.CurrentCulture;
         m_maker = IndexOf(Maker);
         m_model = IndexOf(Model);
         BuildColumns();
         BuildFacets(filters ?? Enumerable.Empty<string>());
         foreach (LibraryPart part in m_parts)
         {
            StringBuilder text = new StringBuilder(part.Name);
            foreach (LibraryColumn column in Columns)
            {
               text.Append('\n').Append(Text(part, column));
            }
            m_haystack[part] = text.ToString().ToLowerInvariant();
         }
         Refresh();
      }

      /// <summary>A name without its spaces.</summary>
      private static string Bare(string key)
      {
         // Null becomes empty, and "Cooling Capacity" becomes "CoolingCapacity".
         return (key ?? string.Empty).Replace(" ", "");
      }

      private int IndexOf(string key)
      {
         // Only the field's key is stripped of spaces, so callers pass keys that are already bare.
         // It returns the first match, or -1 when nothing matches.
         return m_fields.FindIndex(f => string.Equals(Bare(f.Key), key, StringComparison.OrdinalIgnoreCase));
      }

      /// <summary>
      /// A field counts as numeric when every non-blank value is a double and there is at least
      /// one. A field with no values at all counts as numeric only if it declares units. A single
      /// string or bool value makes it text.
      /// </summary>
      private bool IsNumberField(int field)
      {
         bool any = false;
         foreach (LibraryPart part in m_parts)
         {
            object value = Value(part, field);
            if (value == null)
            {
               continue;
            }
            if (!(value is double))
            {
               return false;
            }
            any = true;
         }
         return any || m_fields[field].Units.Length > 0;
      }

      private static object Value(LibraryPart part, int field)
      {
         // An index of -1, or one beyond a part's shorter Values array, reads as blank rather than
         // failing.
         if (field < 0 || field >= part.Values.Length)
         {
            return null;
         }
         object value = part.Values[field];
         // A whitespace-only string counts as blank, so every caller treats it the same as a
         // missing value.
         if (value is string && ((string) value).Trim().Length == 0)
         {
            return null;
         }
         return value;
      }

      private void BuildColumns()
      {
         // The indices are in the order X, Z, Y, and the label's W × D × H follows that order.
         // Size.X also supplies the column's units.
         int[] size = {IndexOf("Size.X"), IndexOf("Size.Z"), IndexOf("Size.Y")};
         // Width and depth must both exist before the axes are merged; otherwise each Size.* field
         // becomes an ordinary column below.
         bool sized = size[0] >= 0 && size[1] >= 0;
         bool made = false;
         for (int field = 0; field < m_fields.Count; field++)
         {
            string name = Bare(m_fields[field].Key);
            // Internal fields and direction components never become columns.
            if (Internal.Contains(name, StringComparer.OrdinalIgnoreCase) ||
                name.EndsWith("Direction.X", StringComparison.OrdinalIgnoreCase) || name.EndsWith("Direction.Z", StringComparison.OrdinalIgnoreCase) || name.EndsWith("Direction.Y", StringComparison.OrdinalIgnoreCase))
            {
               continue;
            }

            // One size column instead of one per axis, when at least width and depth are there.
            if (name.StartsWith("Size.", StringComparison.OrdinalIgnoreCase) && sized)
            {
               // The merged column takes the place of the first Size.* field; every later Size.*
               // field is skipped.
               if (!made)
               {
                  made = true;
                  // A missing height is dropped, so the column holds either {X, Z} or {X, Z, Y},
                  // and the label follows from that count.
                  int[] axes = size.Where(f => f >= 0).ToArray();
                  LibraryColumn column = new LibraryColumn
                  {
                     Key = "Size",
                     Label = axes.Length == 3 ? "Size (W × D × H)" : "Size (W × D)",
                     IsNumber = true,
                     Fields = axes,
                     Units = PrettyUnits(m_fields[size[0]].Units),
                  };
                  Columns.Add(column);
               }
               continue;
            }

            // Text columns get no units, even if the field declares some.
            bool numeric = IsNumberField(field);
            LibraryColumn ordinary = new LibraryColumn { Key = m_fields[field].Key, Label = m_fields[field].Label, IsNumber = numeric, Fields = new[] {field}, Units = numeric ? PrettyUnits(m_fields[field].Units) : string.Empty };
            if (string.Equals(name, "PercentOpenArea", StringComparison.OrdinalIgnoreCase) && ordinary.Units.Length == 0)
            {
               ordinary.Units = "%";
            }

            // Large wattages read better in kW than as 12,000 W.
            if (numeric && m_fields[field].Units == "W" && m_parts.Any(p =>
            {
               object v = Value(p, field);
               return v is double && Math.Abs((double) v) >= 1000;
            }))
            {
               ordinary.Scale = 1e-3;
               ordinary.Units = "kW";
            }
            Columns.Add(ordinary);
         }

         // A catalog without a model name field still gets a model column.
         if (m_model < 0 && m_parts.Count > 0)
         {
            // The placeholder field -1 always reads as blank, but the public Text sees Fields[0]
            // equal to m_model, which is also -1, and shows Title, which is the part's name.
            Columns.Insert(0, new LibraryColumn {Key = Model, Label = "Model", Units = string.Empty, Fields = new[] {-1}});
         }

         foreach (LibraryColumn column in Columns)
         {
            int rank = Array.FindIndex(Key, k => string.Equals(k, Bare(column.Key), StringComparison.OrdinalIgnoreCase));
            // Only columns whose bare key is in Key start in the grid.
            column.InGrid = rank >= 0;
            string head;
            if (!Short.TryGetValue(Bare(column.Key), out head))
            {
               head = column.Label;
            }
            // The Size column keeps its own label, which names the axes, instead of the short
            // "Size".
            if (column.Key == "Size")
            {
               head = column.Label;
            }
            // Units go on a second header line.
            column.Header = column.Units.Length > 0 ? head + "\n" + column.Units : head;
         }
         // The grid follows the order of the Key list, not the order of the fields.
         List<LibraryColumn> grid = Columns.Where(c => c.InGrid).OrderBy(c => Array.FindIndex(Key, k => string.Equals(k, Bare(c.Key), StringComparison.OrdinalIgnoreCase))).ToList();

         // A catalog with nothing the list knows by name still shows something useful.
         if (grid.Count < 2)
         {
            // With fewer than two known columns, the first six columns in build order replace the
            // ranked grid.
            grid = Columns.Take(6).ToList();
            foreach (LibraryColumn column in grid)
            {
               column.InGrid = true;
            }
         }

         // Everything kept but not shown stays available to search and to sort.
         List<LibraryColumn> left = Columns.Where(c => !grid.Contains(c)).ToList();
         // Grid columns come first, so GridColumns and Details both keep that order.
         Columns.Clear();
         Columns.AddRange(grid);
         Columns.AddRange(left);
      }

      private void BuildFacets(IEnumerable<string> filters)
      {
         List<int> wanted = new List<int>();
         // The candidates are the maker field, then the group field, then the requested filters.
         // Filter keys are stripped of spaces first, because IndexOf strips only the field side.
         foreach (int field in new[] {m_maker, IndexOf(Group)}.Concat(filters.Select(k => IndexOf(Bare(k)))))
         {
            // Missing fields, duplicates and numeric fields are dropped here, before the limit
            // below is checked.
            if (field >= 0 && !wanted.Contains(field) && !IsNumberField(field))
            {
               wanted.Add(field);
            }
         }
         foreach (int field in wanted)
         {
            // At most three filters are made; the count is of filters actually added, so a skipped
            // candidate does not use up a slot.
            if (Facets.Count == 3)
            {
               break;
            }
            string name = Bare(m_fields[field].Key);
            // Internal fields are skipped, except Type.
            if (Internal.Contains(name, StringComparer.OrdinalIgnoreCase) && !string.Equals(name, "Type", StringComparison.OrdinalIgnoreCase))
            {
               continue;
            }
            int choices = m_parts.Select(p => Display(Value(p, field))).Where(s => s.Length > 0).Distinct(StringComparer.OrdinalIgnoreCase).Count();
            // A field whose parts all share one non-blank value, ignoring case, cannot narrow
            // anything, so it gets no filter, and the next candidate can take its place.
            if (choices < 2)
            {
               continue;
            }
            string label;
            if (!Short.TryGetValue(name, out label))
            {
               label = m_fields[field].Label;
            }
            Facets.Add(new LibraryFacet {Key = m_fields[field].Key, Label = label, Field = field});
         }
      }

      /// <summary>
      /// Filter matching and option counting compare these strings, so how a value is displayed
      /// also decides which option it falls under. Doubles use three significant figures in the
      /// list's culture.
      /// </summary>
      private string Display(object value)
      {
         if (value == null)
         {
            return string.Empty;
         }
         if (value is bool)
         {
            return (bool) value ? "Yes" : "No";
         }
         if (value is double)
         {
            return Number((double) value, m_culture);
         }
         return value.ToString().Trim();
      }

      public LibraryFacet Facet(string key)
      {
         return Facets.FirstOrDefault(f => string.Equals(f.Key, key, StringComparison.OrdinalIgnoreCase));
      }

      public void Choose(string facetKey, string value)
      {
         LibraryFacet facet = Facet(facetKey);
         if (facet == null)
         {
            return;
         }
         // Null or empty clears the filter. Matches compares the value with the display text,
         // ignoring case, so the value should be a LibraryChoice.Value. An unknown facet key is
         // ignored.
         facet.Selected = string.IsNullOrEmpty(value) ? null : value;
         Refresh();
      }

      public void ClearFilters()
      {
         // The search is cleared as well; the sort is kept.
         Search = string.Empty;
         foreach (LibraryFacet facet in Facets)
         {
            facet.Selected = null;
         }
         Refresh();
      }

      public void SortBy(string key)
      {
         // Choosing the current key again only flips the direction. While nothing is sorted, a
         // null key also counts as the same key, so it reverses the default maker and model order.
         if (string.Equals(SortKey, key, StringComparison.OrdinalIgnoreCase))
         {
            Ascending = !Ascending;
            return;
         }
         LibraryColumn column = Column(key);
         // A key that matches no column clears the sort. A new numeric column starts descending,
         // and a text column or no column starts ascending.
         SortKey = column == null ? null : column.Key;
         Ascending = column == null || !column.IsNumber;
      }

      /// <summary>Which grid columns survive when the window is narrower than the catalog.</summary>
      /// <remarks>
      /// Columns are kept by rank (model, maker, numbers, size, the rest) while they fit; the
      /// first one is always kept. The result keeps the grid's order.
      /// </remarks>
      public List<LibraryColumn> Fit(Func<LibraryColumn, int> width, int available)
      {
         // Columns are taken greedily. One that does not fit is skipped, but later, narrower ones
         // can still be added. With 300 available and widths model 120, maker 100, cooling 90 and
         // size 70, cooling is skipped at 310 and size is kept at 290. The first column is kept
         // even when it alone is too wide.
         List<LibraryColumn> grid = GridColumns.ToList();
         List<LibraryColumn> wanted = grid.OrderBy(c => Rank(c)).ThenBy(c => grid.IndexOf(c)).ToList();
         HashSet<LibraryColumn> kept = new HashSet<LibraryColumn>();
         int used = 0;
         foreach (LibraryColumn column in wanted)
         {
            int size = width(column);
            if (kept.Count > 0 && used + size > available)
            {
               continue;
            }
            kept.Add(column);
            used += size;
         }
         return grid.Where(kept.Contains).ToList();
      }

      private static int Rank(LibraryColumn column)
      {
         // Keys are compared exactly here, unlike the bare, case-insensitive lookups elsewhere.
         if (column.Key == Model)
         {
            return 0;
         }
         if (column.Key == Maker)
         {
            return 1;
         }
         if (column.IsNumber && column.Key != "Size")
         {
            return 2;
         }
         return column.Key == "Size" ? 3 : 4;
      }

      public LibraryColumn Column(string key)
      {
         return Columns.FirstOrDefault(c => string.Equals(c.Key, key, StringComparison.OrdinalIgnoreCase));
      }

      private bool Matches(LibraryPart part, LibraryFacet except)
      {
         foreach (LibraryFacet facet in Facets)
         {
            // The facet passed as except is ignored, so Refresh can count a facet's options as if
            // that facet were not yet chosen.
            if (facet == except || facet.Selected == null)
            {
               continue;
            }
            if (!string.Equals(Display(Value(part, facet.Field)), facet.Selected, StringComparison.OrdinalIgnoreCase))
            {
               return false;
            }
         }
         if (m_search.Count > 0)
         {
            string text = m_haystack[part];
            // Every term must appear somewhere in the part's search text, ordinally; terms are
            // joined by AND.
            foreach (string term in m_search)
            {
               if (text.IndexOf(term, StringComparison.Ordinal) < 0)
               {
                  return false;
               }
            }
         }
         return true;
      }

      /// <summary>Counts beside each option describe what choosing it would leave, given the other filters and the search.</summary>
      private void Refresh()
      {
         // For each facet, every non-blank value gets a counter, but a part adds to it only if it
         // passes the other filters and the search. For example, with makers A (5) and B (3) and a
         // search that leaves two A parts, the choices are "Any manufacturer (2)" and "A (2)", and
         // B is dropped.
         foreach (LibraryFacet facet in Facets)
         {
            Dictionary<string, int> counts = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase);
            Dictionary<string, string> shown = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (LibraryPart part in m_parts)
            {
               string value = Display(Value(part, facet.Field));
               if (value.Length == 0)
               {
                  continue;
               }
               if (!counts.ContainsKey(value))
               {
                  counts[value] = 0;
                  // Values that differ only in case share one counter, and the first spelling seen
                  // is the one shown, so "Abc" and "ABC" merge under whichever comes first.
                  shown[value] = value;
               }
               if (Matches(part, facet))
               {
                  counts[value]++;
               }
            }
            // The "Any" choice counts the parts that pass everything except this facet.
            int all = m_parts.Count(p => Matches(p, facet));
            // Its value is null, so choosing it clears the filter.
            facet.Choices = new List<LibraryChoice> {new LibraryChoice(null, all, "Any " + facet.Label.ToLower(m_culture))};
            // Options are ordered by Natural.Instance, not by count.
            foreach (string value in counts.Keys.OrderBy(v => v, Natural.Instance))
            {
               int count = counts[value];

               // An empty choice is only offered while it is the selected one.
               if (count <= 0 && !string.Equals(value, facet.Selected, StringComparison.OrdinalIgnoreCase))
               {
                  continue;
               }
               facet.Choices.Add(new LibraryChoice(shown[value], count, shown[value] + " (" + count.ToString("N0", m_culture) + ")"));
            }
         }
      }

      /// <summary>The filtered, sorted list.</summary>
      public List<LibraryPart> Shown()
      {
         // Counts are refreshed first, so they agree with the list being returned, which Search
         // and SortBy do not ensure by themselves.
         Refresh();
         List<LibraryPart> shown = m_parts.Where(p => Matches(p, null)).ToList();
         LibraryColumn column = SortKey == null ? null : Column(SortKey);
         Comparison<LibraryPart> byMakerModel = (a, b) =>
         {
            int order = Natural.Instance.Compare(Display(Value(a, m_maker)), Display(Value(b, m_maker)));
            if (order == 0)
            {
               order = Natural.Instance.Compare(Title(a), Title(b));
            }
            // The ordinal GUID comparison gives a total order, since List.Sort is not stable and
            // parts that are otherwise equal could change places.
            return order != 0 ? order : string.CompareOrdinal(a.Guid, b.Guid);
         };
         Comparison<LibraryPart> comparison = byMakerModel;
         if (column != null)
         {
            int sign = Ascending ? 1 : -1;
            comparison = (a, b) =>
            {
               bool blankA = IsBlank(a, column);
               bool blankB = IsBlank(b, column);

               // Blanks come last either way instead of swapping ends with the sort.
               if (blankA || blankB)
               {
                  // Two blank parts fall back to the ascending maker and model order.
                  return blankA == blankB ? byMakerModel(a, b) : (blankA ? 1 : -1);
               }
               int order = Compare(a, b, column);
               // Ties also use the ascending maker and model order, whatever the direction.
               return order != 0 ? sign * order : byMakerModel(a, b);
            };
         }
         else if (!Ascending)
         {
            // With no column and Ascending false, as after SortBy on a key that matches no column
            // while unsorted, the default order is reversed.
            comparison = (a, b) => byMakerModel(b, a);
         }
         shown.Sort(comparison);
         return shown;
      }

      private bool IsBlank(LibraryPart part, LibraryColumn column)
      {
         // Number columns are blank when no field holds a double; text columns are blank when
         // their cell text is empty.
         return column.IsNumber ? Number(part, column) == null : Text(part, column).Length == 0;
      }

      private int Compare(LibraryPart a, LibraryPart b, LibraryColumn column)
      {
         if (column.IsNumber)
         {
            // Number is not null here, because Shown calls this only after both IsBlank checks are
            // false.
            double x = Number(a, column).Value, y = Number(b, column).Value;
            return x.CompareTo(y);
         }
         return Natural.Instance.Compare(Text(a, column), Text(b, column));
      }

      /// <remarks>
      /// The product of the column's first two numeric fields: one value for most columns, width
      /// times depth for Size, so that it sorts by footprint rather than by width alone.
      /// </remarks>
      private double? Number(LibraryPart part, LibraryColumn column)
      {
         double value = 1;
         int used = 0;

         // Height is left out, so only the footprint counts.
         foreach (int field in column.Fields.Take(2))
         {
            // Values that are not doubles are skipped rather than making the result blank, so a
            // Size with only a depth sorts by depth. For example, 0.6 × 1.2 gives 0.72. Scale is
            // not applied.
            object raw = Value(part, field);
            if (!(raw is double))
            {
               continue;
            }
            value *= (double) raw;
            used++;
         }
         return used == 0 ? (double?) null : value;
      }

      /// <summary>What a cell shows; the model column shows the part's title.</summary>
      public string Text(LibraryPart part, LibraryColumn column)
      {
         // The model column's blank values fall back to the part name through Title. Every other
         // column uses three figures.
         return column.Fields.Length == 1 && column.Fields[0] == m_model ? Title(part) : Text(part, column, 3);
      }

      /// <remarks>Numbers are rounded to the given count of significant figures.</remarks>
      private string Text(LibraryPart part, LibraryColumn column, int figures)
      {
         // The Size cell is empty unless every axis holds a double; Scale is not applied to it.
         if (column.Key == "Size")
         {
            List<string> axes = new List<string>();
            foreach (int field in column.Fields)
            {
               object raw = Value(part, field);
               if (!(raw is double))
               {
                  return string.Empty;
               }
               axes.Add(Number((double) raw, m_culture, figures));
            }
            return string.Join(" × ", axes);
         }
         object value = Value(part, column.Fields[0]);
         // Scale multiplies doubles only; bools, strings and blanks go through Display.
         return value is double ? Number((double) value * column.Scale, m_culture, figures) : Display(value);
      }

      /// <summary>The model name, or the part's library name when it has none.</summary>
      public string Title(LibraryPart part)
      {
         string model = Display(Value(part, m_model));
         // A blank model, or a catalog with no model field, gives the part's library name.
         return model.Length > 0 ? model : part.Name;
      }

      /// <summary>The part's values for each filter, joined.</summary>
      public string Subtitle(LibraryPart part)
      {
         // Values follow the order of the facets, and blanks are skipped.
         List<string> bits = new List<string>();
         foreach (LibraryFacet facet in Facets)
         {
            string value = Display(Value(part, facet.Field));
            if (value.Length > 0)
            {
               bits.Add(value);
            }
         }
         return string.Join(" · ", bits);
      }

      /// <summary>
      /// Every column is listed, shown or not, in Columns order, with five figures and the full
      /// label. This calls the private Text, so the model column shows the model field itself; a
      /// placeholder model column gives empty text and is left out.
      /// </summary>
      public List<KeyValuePair<string, string>> Details(LibraryPart part)
      {
         List<KeyValuePair<string, string>> rows = new List<KeyValuePair<string, string>>();
         foreach (LibraryColumn column in Columns)
         {
            string value = Text(part, column, 5);
            if (value.Length == 0)
            {
               continue;
            }
            if (column.Units.Length > 0)
            {
               // Units follow a space, except "%", so the rows read "45%" and "12.5 kW".
               value += (column.Units == "%" ? "" : " ") + column.Units;
            }
            rows.Add(new KeyValuePair<string, string>(column.Label, value));
         }
         // The library name is added only when it differs from the title, ignoring case.
         if (part.Name.Length > 0 && !string.Equals(part.Name, Title(part), StringComparison.OrdinalIgnoreCase))
         {
            rows.Add(new KeyValuePair<string, string>("Library name", part.Name));
         }
         return rows;
      }

      /// <summary>"3 of 27 cooling units", or just "27 cooling units" when nothing is filtered out.</summary>
      public string CountText(int shown)
      {
         // The noun agrees with the total count, so one shown part of 27 reads "1 of 27 cooling
         // units".
         string all = Count.ToString("N0", m_culture) + " " + Noun(Catalog, Count);
         // When a filter is active but removes nothing, the text still reads "27 of 27".
         return shown == Count && !IsFiltered ? all : shown.ToString("N0", m_culture) + " of " + all;
      }

      /// <summary>The catalog's kind as a noun, plural unless the count is one.</summary>
      public static string Noun(string catalog, int count)
      {
         string kind = Kind(catalog);
         // Any other kind, including GENERAL, becomes "part"; the plural adds an "s".
         string noun = kind == "CRAC" ? "cooling unit" : kind == "TILE" ? "floor tile" : kind == "RACK" ? "rack" : kind == "GROUP" ? "group" : "part";
         return count == 1 ? noun : noun + "s";
      }

      /// <summary>"CRAC_Catalog" reads as "Cooling units".</summary>
      public static string FriendlyCatalog(string catalog)
      {
         string kind = Kind(catalog);
         switch (kind)
         {
            case "CRAC": return "Cooling units";
            case "TILE": return "Floor tiles";
            case "RACK": return "Racks";
            case "GROUP": return "Groups";
            case "GENERAL": return "General";
         }
         // An unknown kind loses the "_Catalog" suffix, underscores become spaces, and the first
         // letter is capitalized, so "pipe_fittings_Catalog" becomes "Pipe fittings".
         string text = (catalog ?? string.Empty).Trim();
         if (text.EndsWith("_Catalog", StringComparison.OrdinalIgnoreCase))
         {
            text = text.Substring(0, text.Length - "_Catalog".Length);
         }
         return Sentence(text.Replace('_', ' ').Trim());
      }

      /// <summary>"CRAC" out of "CRAC_Catalog", whatever case it happens to be in.</summary>
      private static string Kind(string catalog)
      {
         string text = (catalog ?? string.Empty).Trim();
         if (text.EndsWith("_Catalog", StringComparison.OrdinalIgnoreCase))
         {
            text = text.Substring(0, text.Length - "_Catalog".Length);
         }
         // The case is upper-invariant, so "crac_catalog" and "CRAC_Catalog" both give "CRAC".
         return text.ToUpperInvariant();
      }

      /// <summary>"Refrigeration Library" becomes "Refrigeration library".</summary>
      public static string FriendlyLibrary(string library)
      {
         // For example, "Refrigeration_Library" becomes "Refrigeration library".
         string text = (library ?? string.Empty).Replace('_', ' ').Trim();
         if (text.EndsWith(" Library", StringComparison.OrdinalIgnoreCase))
         {
            text = text.Substring(0, text.Length - " Library".Length) + " library";
         }
         return Sentence(text);
      }

      /// <remarks>
      /// Splits a camel-case or underscored name into a sentence ("FlowRate" becomes "Flow rate"),
      /// keeping acronyms in capitals. A name that already has spaces is returned as it is.
      /// </remarks>
      public static string Words(string name)
      {
         if (string.IsNullOrEmpty(name) || name.IndexOf(' ') >= 0)
         {
            return name ?? string.Empty;
         }
         List<string> words = new List<string>();
         int begin = 0;
         for (int index = 1; index <= name.Length; index++)
         {
            // A boundary falls at an underscore, at a capital after a lowercase letter, or at the
            // last capital of a run that is followed by a lowercase letter. So "CRACType" splits
            // before "T" and gives "CRAC type".
            bool boundary = index == name.Length || name[index] == '_' ||
               (char.IsUpper(name[index]) && (char.IsLower(name[index - 1]) || (index + 1 < name.Length && char.IsUpper(name[index - 1]) && char.IsLower(name[index + 1]))));
            if (!boundary)
            {
               continue;
            }
            // Underscores are trimmed from each piece, so "heat_load" gives "Heat load".
            string word = name.Substring(begin, index - begin).Trim('_');
            if (word.Length > 0)
            {
               bool acronym = word.Length > 1 && word.All(char.IsUpper);
               // The first word and acronyms keep their case; every other word gets a lowercase
               // first letter.
               words.Add(words.Count == 0 || acronym ? word : char.ToLowerInvariant(word[0]) + word.Substring(1));
            }
            begin = index;
         }

         // A one-letter word would read wrongly, so then only the underscores become spaces.
         return words.Any(w => w.Length == 1) ? name.Replace('_', ' ') : Sentence(string.Join(" ", words));
      }

      private static string Sentence(string text)
      {
         // Only the first character is raised; the rest is left as it is.
         return text.Length == 0 ? text : char.ToUpperInvariant(text[0]) + text.Substring(1);
      }

      public static string PrettyUnits(string units)
      {
         string text = units ?? string.Empty;
         // The match is exact and case-sensitive. Unknown units are returned unchanged, and null
         // becomes empty.
         switch (text)
         {
            case "C": return "°C";
            case "F": return "°F";
            case "R": return "°R";
            case "m3/s": return "m³/s";
            case "m3/h": return "m³/h";
            case "m2": return "m²";
            case "ft2": return "ft²";
            case "in2": return "in²";
            default: return units ?? string.Empty;
         }
      }

      /// <remarks>
      /// Values are rarely round numbers, so only the displayed text is rounded, to three
      /// significant figures by default.
      /// </remarks>
      public static string Number(double value, CultureInfo culture)
      {
         return Number(value, culture, 3);
      }

      public static string Number(double value, CultureInfo culture, int figures)
      {
         // NaN and infinity show as empty text, and anything smaller than 1e-12 in magnitude shows
         // as "0", which also keeps Log10 away from zero.
         if (double.IsNaN(value) || double.IsInfinity(value))
         {
            return string.Empty;
         }
         if (Math.Abs(value) < 1e-12)
         {
            return "0";
         }
         int magnitude = (int) Math.Floor(Math.Log10(Math.Abs(value)));
         // With 12345 and three figures, the magnitude is 4 and decimals is -2. The value is
         // rounded to a step of 100, giving 12300, which prints as "12,300" in a culture with
         // comma grouping.
         int decimals = figures - 1 - magnitude;
         double rounded;
         if (decimals >= 0)
         {
            // The cap of 15 keeps very small values within the range of digits Math.Round accepts.
            rounded = Math.Round(value, Math.Min(decimals, 15), MidpointRounding.AwayFromZero);
         }
         else
         {
            double step = Math.Pow(10, -decimals);
            rounded = Math.Round(value / step, MidpointRounding.AwayFromZero) * step;
         }

         // Rounding up into the next power of ten leaves room for one decimal fewer.
         if (rounded != 0 && (int) Math.Floor(Math.Log10(Math.Abs(rounded))) > magnitude)
         {
            // For example, 9.996 rounds to 10, whose magnitude is 1. That drops decimals from 2 to
            // 1, and the text "10.0" is then trimmed to "10".
            decimals--;
         }
         string text = rounded.ToString("N" + Math.Max(decimals, 0), culture);
         string separator = culture.NumberFormat.NumberDecimalSeparator;
         // Zeros are trimmed only after a decimal separator, so 2.50 becomes "2.5", while the
         // whole number "1,200" keeps its zeros.
         if (decimals > 0 && text.Contains(separator))
         {
            text = text.TrimEnd('0');
            if (text.EndsWith(separator))
            {
               text = text.Substring(0, text.Length - separator.Length);
            }
         }
         return text;
      }
   }
}
