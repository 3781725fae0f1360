/*
 * Builds a read-only LibraryList snapshot of one component-library catalog from the live Comm
 * tree. Libraries and Catalogs list the names a caller can pick from. Read resolves the library
 * and table, keeps the usable columns named in the table's WhereByColumnFields, fetches every row
 * in one paged query, and passes each cell through Value. Units, headings and filter fields are
 * collected alongside, so the list describes its own layout. When the library or catalog cannot be
 * resolved, Read returns an empty list instead of throwing.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Linq;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Forms.Models;

namespace Welvoro.CoolSim.Specs
{
    /// <summary>Reads the component-library catalog off the live Comm tree into the
    /// LibraryList model. Headless: it never creates tables or touches UI state.
    /// Numeric cells of the filtered fields are unit-converted via
    /// UnitsManager.ConvertDouble into the preferred units, so callers get
    /// display-unit values with no further conversion.</summary>
    public static class LibraryCatalogReader
    {
        /// <summary>Names of every Library child under the current application.</summary>
        public static List<string> Libraries(ICommContext context)
        {
            // Names keep the order GetLibraries returns; nothing is sorted or de-duplicated.
            List<string> names = new List<string>();
            IList<ILibraryComm> libraries = context.CurrentMainApplication.GetLibraries();
            foreach (ILibraryComm l in libraries)
            {
                names.Add(l.Name);
            }
            return names;
        }

        /// <summary>Names of the registered catalog tables of one library.</summary>
        public static List<string> Catalogs(string libraryName, ICommContext context)
        {
            List<string> names = new List<string>();
            // A null or empty name gives an empty list without asking the application.
            ILibraryComm library = string.IsNullOrEmpty(libraryName)
                ? null
                : context.CurrentMainApplication.GetLibrary(libraryName);
            if (library == null)
            {
                return names;
            }
            // Only children typed ILibraryTableComm are listed; any other children of the library
            // are skipped.
            foreach (ILibraryTableComm t in library.GetCommChildren<ILibraryTableComm>())
            {
                names.Add(t.Name);
            }
            return names;
        }

        /// <summary>Reads one catalog of one library. The resulting list carries the
        /// invariant culture.</summary>
        public static LibraryList Read(string libraryName, string catalogName,
            ICommContext context)
        {
            CultureInfo invariant = Config.Instance.InvariantCultureInfo;
            List<LibraryField> fields = new List<LibraryField>();
            List<LibraryPart> parts = new List<LibraryPart>();

            ILibraryComm library = string.IsNullOrEmpty(libraryName)
                ? null
                : context.CurrentMainApplication.GetLibrary(libraryName);
            // A missing library, an empty catalog name or a catalog the library does not contain
            // all give an empty list that still carries catalogName.
            if (library == null || string.IsNullOrEmpty(catalogName)
                || !library.Contains(catalogName))
            {
                return new LibraryList(catalogName, fields, parts, null, invariant);
            }

            ILibraryTableComm table = library.GetTable(catalogName, context);

            // Comma-separated short names, scalar columns only.
            // A column whose expression is non-empty is a computed formula and has
            // no scalar value in the DB, so it is dropped from the model and never
            // read or unit-converted.
            List<IDataColumnComm> columns = new List<IDataColumnComm>();
            List<string> shortNames = new List<string>();
            // A null WhereByColumnFields counts as no columns, so the list ends up with no fields
            // and no parts.
            string whereFields = table.WhereByColumnFields ?? string.Empty;
            foreach (string raw in StringUtilities.SplitByComma(whereFields))
            {
                string name = raw.Trim();
                // The column is looked up by GetFinalProperShortName of the trimmed entry, but the
                // trimmed entry itself is what goes into shortNames and the LibraryField. Blank
                // entries, such as the middle of "A,,B", are skipped.
                IDataColumnComm column = name.Length == 0
                    ? null
                    : table.GetColumn(StringUtilities.GetFinalProperShortName(name), context);
                // A repeated name is kept once, so "Name, Name" yields one column. columns and
                // shortNames grow together and stay index-aligned, which units, fields and values
                // all rely on.
                if (column != null && string.IsNullOrEmpty(column.Expression) && !shortNames.Contains(name))
                {
                    columns.Add(column);
                    shortNames.Add(name);
                }
            }

            // One batched query for every part's cells.
            DataTable dt = null;
            // Rows are fetched only when the table exists in the database and at least one column
            // survived. Otherwise dt stays null and the list has fields but no parts.
            if (table.HasCreatedTable && columns.Count > 0)
            {
                int count = library.GetCommCount(
                    StringUtilities.GetProperName(catalogName), context);
                if (count > 0)
                {
                    // Offset 0 with a page size equal to the row count returns all rows in one
                    // call, ordered by Name.
                    dt = library.GetPagedCommList(0, count, "Name", true, catalogName,
                        DataUtilities.MakeAllProperShortStrings(
                            DataUtilities.MakeAllProperStrings(shortNames)), context);
                }
            }

            string[] units = new string[columns.Count];
            for (int i = 0; i < columns.Count; i++)
            {
                IDataColumnComm col = columns[i];
                // A column with no Quantity, or whose preferred-units lookup returns null, gets an
                // empty unit string. Value reads that as "do not convert".
                units[i] = string.IsNullOrEmpty(col.Quantity)
                    ? string.Empty
                    : context.CurrentMainApplication.GetPreferredUnitsForQuantity(
                          col.Quantity, context) ?? string.Empty;

                string header = col.Label;
                // GetColumHeading is tried only on the concrete LibraryTableComm, and it gets a
                // new empty DataTable when no rows were fetched. An exception or a null result
                // keeps col.Label.
                LibraryTableComm concrete = table as LibraryTableComm;
                if (concrete != null)
                {
                    try
                    {
                        header = concrete.GetColumHeading(dt ?? new DataTable(), col.Name, context) ?? header;
                    }
                    catch (Exception)
                    {
                        // Fall back to the column's own label.
                    }
                }
                fields.Add(new LibraryField(shortNames[i], header, units[i]));
            }

            // GUID and Name are matched case-insensitively among the kept short names. An index of
            // -1 gives every part an empty string for that identifier.
            int guidColumn = shortNames.FindIndex(
                delegate(string n) { return string.Equals(n, "GUID", StringComparison.OrdinalIgnoreCase); });
            int nameColumn = shortNames.FindIndex(
                delegate(string n) { return string.Equals(n, "Name", StringComparison.OrdinalIgnoreCase); });

            if (dt != null)
            {
                foreach (DataRow row in dt.Rows)
                {
                    object[] values = new object[columns.Count];
                    for (int i = 0; i < columns.Count; i++)
                    {
                        string columnName = columns[i].Name;
                        // A column absent from the query result leaves null in its slot, so values
                        // always has one entry per field.
                        values[i] = dt.Columns.Contains(columnName)
                            ? Value(row[columnName], columns[i], units[i])
                            : null;
                    }
                    // The identifiers come from the already converted values, so they are the
                    // ToString of what Value returned.
                    parts.Add(new LibraryPart(
                        guidColumn < 0 ? string.Empty : (values[guidColumn]?.ToString() ?? string.Empty),
                        nameColumn < 0 ? string.Empty : (values[nameColumn]?.ToString() ?? string.Empty),
                        values));
                }
            }

            // FilterFields is split with the same comma splitter as the where-fields, and null
            // counts as empty.
            return new LibraryList(
                catalogName,
                fields,
                parts,
                StringUtilities.SplitByComma(table.FilterFields ?? string.Empty),
                invariant);
        }

        /// <summary>Converts a cell's raw database value: Boolean columns to a bool,
        /// numbers from base units into the given units, dates to "yyyy-MM-dd" text
        /// and anything else to a plain string.</summary>
        static object Value(object raw, IDataColumnComm column, string units)
        {
            // Database nulls become null, whatever the column type.
            if (raw == null || raw is DBNull)
            {
                return null;
            }
            if (column.DataType == Welvoro.Comm.Base.FieldTypes.Boolean)
            {
                if (raw is bool)
                {
                    return raw;
                }
                // A non-bool Boolean cell is read as text after trimming. "1", "true" and "yes"
                // give true; "0", "false" and "no" give false, case-insensitively. Anything else,
                // such as "Y", comes back as the trimmed string.
                string b = Convert.ToString(raw, CultureInfo.InvariantCulture).Trim();
                if (b == "1" || b.Equals("true", StringComparison.OrdinalIgnoreCase)
                    || b.Equals("yes", StringComparison.OrdinalIgnoreCase))
                {
                    return true;
                }
                if (b == "0" || b.Equals("false", StringComparison.OrdinalIgnoreCase)
                    || b.Equals("no", StringComparison.OrdinalIgnoreCase))
                {
                    return false;
                }
                return b;
            }
            // Only these six numeric types are converted. Other types, such as byte, fall through
            // to ToString.
            if (raw is float || raw is double || raw is decimal || raw is int || raw is long || raw is short)
            {
                double value = Convert.ToDouble(raw, CultureInfo.InvariantCulture);
                // The value goes from the quantity's base units into the preferred units. With no
                // units the number is returned unconverted but as a double, so an int 5 becomes
                // 5.0.
                if (units.Length > 0)
                {
                    value = UnitsManager.Instance.ConvertDouble(
                        value, column.Quantity,
                        UnitsManager.Instance.GetQuantityBaseUnits(column.Quantity), units);
                }
                return value;
            }
            if (raw is DateTime)
            {
                DateTime d = (DateTime)raw;
                // The time of day is dropped; only the date is kept.
                return d.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture);
            }
            return raw.ToString();
        }
    }
}
