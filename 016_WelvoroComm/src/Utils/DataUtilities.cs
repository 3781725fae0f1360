/*
 * Extension helpers that move data between dictionaries, DataSets, arrays, delimited strings and
 * comma-separated files. Both dictionary merges build a new map in which later sources win on a
 * shared key. The string helpers come in matching pairs: ToFormattedString and FromFormattedString
 * use _EQ_ and _NL_ markers, while GetNamedData* and GetNamed*FromString use a comma list of name,
 * count and items, so each parser reads what its partner writes. MergeCVSData reads two files into
 * per-row dictionaries, hands them to MergePropertyData to match rows on chosen fields, and writes
 * the combined rows back out.
 */
using System;
using System.Linq;
using System.Collections.Generic;

using System.Text;

using System.Collections;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Xml.Serialization;


using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Utils
{
    [System.Diagnostics.CodeAnalysis.ExcludeFromCodeCoverage()]
    public static class DataUtilities
    {
        /// <summary>
        /// Copies me and then each of others, in order, into a new T, so me is left unchanged and a
        /// key found in several sources takes the value from the last one. Example: me {a:1} with
        /// others {a:2, b:3} gives {a:2, b:3}.
        /// </summary>
        public static T MergeLeft<T, K, V>(this T me, params IDictionary<K, V>[] others)
where T : IDictionary<K, V>, new()
        {
            T newMap = new T();
            // Wrapping me in a one-item list lets it be enumerated first, ahead of the params
            // sources.
            foreach (IDictionary<K, V> src in new List<IDictionary<K, V>> { me }.Concat(others))
            {
                foreach (KeyValuePair<K, V> p in src)
                {
                    newMap[p.Key] = p.Value;
                }
            }
            return newMap;
        }

        /// <summary>
        /// Untyped form of the merge: each key and value is cast to T and V, so an entry of another
        /// type throws InvalidCastException, and later dictionaries overwrite earlier keys in the
        /// new Dictionary.
        /// </summary>
        public static IDictionary<T, V> Merge<T, V>(params IDictionary[] dictionaries)
        {
            IDictionary<T, V> newDictionary = new Dictionary<T, V>();
            for (int y = 0; y < dictionaries.Length; y++)
            {
                foreach (DictionaryEntry di in dictionaries[y])
                {
                    newDictionary[(T)di.Key] = (V)di.Value;
                }
            }
            return newDictionary;
        }

        /// <summary>
        /// Maps a FieldTypes value to the CLR type that holds it. Boolean, Date, Double and Integer
        /// get their own types, while GUID, every String size, Text and any other value fall back
        /// to string.
        /// </summary>
        public static Type GetMappedType(this FieldTypes type)
        {
            switch (type)
            {
                case FieldTypes.Boolean:
                    {
                        return typeof(bool);
                    }
                case FieldTypes.GUID:
                    {
                        return typeof(string);
                    }
                case FieldTypes.String10:
                    {
                        return typeof(string);
                    }
                case FieldTypes.String20:
                    {
                        return typeof(string);
                    }
                case FieldTypes.String50:
                    {
                        return typeof(string);
                    }
                case FieldTypes.String255:
                    {
                        return typeof(string);
                    }
                case FieldTypes.Date:
                    {
                        return typeof(System.DateTime);
                    }
                case FieldTypes.Double:
                    {
                        return typeof(double);
                    }
                case FieldTypes.Integer:
                    {
                        return typeof(int);
                    }
                case FieldTypes.Text:
                    {
                        return typeof(string);
                    }
                    default:
                    {
                        return typeof(string);
                    }
            }
        }

        /// <summary>
        /// Writes each pair as key_EQ_value, joined by _NL_, with the keys sorted first so the same
        /// content always yields the same text. Example: {b:2, a:1} gives a_EQ_1_NL_b_EQ_2.
        /// </summary>
        public static string ToFormattedString(this Dictionary<string, string> data)
        {
            List<string> keys = new List<string>();
            List<string> encodedData = new List<string>();

            foreach (string s in data.Keys)
            { keys.Add(s); }

            keys.Sort();
            foreach (string s in keys)
            { encodedData.Add(s + "_EQ_" + data[s]); }

            return StringUtilities.JoinByString(encodedData, "_NL_");
        }

        /// <summary>
        /// Reverses ToFormattedString: splits the text into entries on _NL_, then takes the first
        /// two pieces of each entry split on _EQ_ as key and value. A repeated key keeps its last
        /// value.
        /// </summary>
        public static Dictionary<string, string> FromFormattedString(this string data)
        {
            List<string> entries = StringUtilities.SplitByString(data, "_NL_");
            Dictionary<string, string> result = new Dictionary<string, string>();
            foreach (string s in entries)
            {
                List<string> pair = StringUtilities.SplitByString(s, "_EQ_");
                result[pair[0]] = pair[1];
            }
            return result;
        }

        /// <summary>
        /// Turns a one-dimensional array into a DataSet with one single-column table, one row per
        /// element. The column type is the runtime element type, so a string[] passed as object[]
        /// yields a string column. Example: {"x","y"} gives two rows.
        /// </summary>
        public static DataSet ToDataSet(this object[] sourceArray)
        {
            // 1. Determine the array type.
            Type arrayType = sourceArray.GetType().GetElementType();
            // 2. Create a DataColumn and set it's DataType.
            DataColumn dataColumn = new DataColumn();
            dataColumn.DataType = arrayType;
            // 3. Create a DataTable, and add the column to it.
            DataTable dataTable = new DataTable();
            dataTable.Columns.Add(dataColumn);
            // 4. Add the values from the array to the column.
            for (int i = 0; i < sourceArray.Length; i++)
            {
                dataTable.Rows.Add(new object[] { sourceArray[i] });
            }
            // 5. Finally, wrap the single table in a DataSet.
            return new DataSet() { Tables = { dataTable } };
        }

        /// <summary>
        /// Dimension 0 of the array gives the rows and dimension 1 the columns, all typed with the
        /// element type. Example: a 2×3 array becomes a table of 2 rows and 3 columns.
        /// </summary>
        public static DataSet ToDataSet(this object[,] sourceArray)
        {
            // 1. Determine the array type.
            Type arrayType = sourceArray.GetType().GetElementType();
            // 2. Calculate the array dimensions.
            var maxRowIndex = sourceArray.GetLength(0);
            var maxColIndex = sourceArray.GetLength(1);
            // 3. Create a DataTable.
            DataTable dataTable = new DataTable();
            // 4. Create the DataTable columns.
            DataColumn[] dataColumnArray = new DataColumn[maxColIndex];
            for (int x = 0; x < maxColIndex; x++)
            {
                dataColumnArray[x] = new DataColumn();
                dataColumnArray[x].DataType = arrayType;
            }
            // 5. Add the columns to the DataTable.
            dataTable.Columns.AddRange(dataColumnArray);
            // 6. Add the values from the array to the table.
            for (int r = 0; r < maxRowIndex; r++)
            {
                object[] objectArray = new object[maxColIndex];
                for (int c = 0; c < maxColIndex; c++)
                {
                    objectArray[c] = sourceArray.GetValue(r, c);
                }
                dataTable.Rows.Add(objectArray);
            }
            // 7. Wrap the single table in a Dataset.
            return new DataSet() { Tables = { dataTable } };
        }

        /// <summary>
        /// Each index along dimension 0 becomes its own table, and dimensions 1 and 2 give that
        /// table's rows and columns. Example: a [2,3,4] array gives a DataSet of 2 tables, each
        /// with 3 rows and 4 columns.
        /// </summary>
        public static DataSet ToDataSet(this object[,,] sourceArray)
        {
            // 1. Determine the array type.
            Type arrayType = sourceArray.GetType().GetElementType();
            // 2. Calculate the array dimensions.
            var maxPageIndex = sourceArray.GetLength(0);
            var maxRowIndex = sourceArray.GetLength(1);
            var maxColIndex = sourceArray.GetLength(2);
            // 3. Create a DataSet.
            DataSet dataSet = new DataSet();
            // 4. Create pages of DataTables.
            for (int p = 0; p < maxPageIndex; p++)
            {
                // 4.1. Create a DataTable.
                DataTable dataTable = new DataTable();
                // 4.2. Create the DataTable columns.
                DataColumn[] dataColumnArray = new DataColumn[maxColIndex];
                for (int c = 0; c < maxColIndex; c++)
                {
                    dataColumnArray[c] = new DataColumn();
                    dataColumnArray[c].DataType = arrayType;
                }
                // 4.3. Add the columns to the DataTable.
                dataTable.Columns.AddRange(dataColumnArray);
                // 4.4. Add the values from the array to the table.
                for (int r = 0; r < maxRowIndex; r++)
                {
                    object[] objectArray = new object[maxColIndex];
                    for (int c = 0; c < maxColIndex; c++)
                    {
                        objectArray[c] = sourceArray.GetValue(p, r, c);
                    }
                    dataTable.Rows.Add(objectArray);
                }
                // 4.5. Add the DataTable to the DataSet.
                dataSet.Tables.Add(dataTable);
            }
            // 5. Return the DataSet to the caller.
            return dataSet;
        }

        /// <summary>
        /// Dumps a table for reading. Each row gets a header with its zero-based number, then one
        /// "name = value" line per column, then a closing rule. An empty table gives an empty
        /// string.
        /// </summary>
        public static string GetTableDataAsString(this DataTable table)
        {
            StringBuilder builder = new StringBuilder();
            int rowCount = 0;
            foreach (DataRow row in table.Rows)
            {
                builder.AppendFormat("Row {0} =====================\n", rowCount++);
                foreach (DataColumn col in table.Columns)
                {
                    builder.AppendFormat("{0} = {1}\n", col.ColumnName, row[col]);
                }
                builder.AppendFormat("============================\n");
            }
            return builder.ToString();
        }

        /// <summary>
        /// Flattens the pairs into one comma list of name, item count and items, in list order,
        /// which GetNamedListFromString reads back. Example: (a,[x,y]) and (b,[]) give a,2,x,y,b,0.
        /// </summary>
        public static string GetNamedDataFromList(this List<CBPair<string, List<string>>> data)
        {
            List<string> temp = new List<string>();
            foreach (CBPair<string, List<string>> item in data)
            {
                temp.Add(item.First);
                temp.Add(item.Second.Count.ToString());
                temp.AddRange(item.Second);
            }
            return StringUtilities.JoinByComma(temp);
        }

        /// <summary>
        /// Same layout as GetNamedDataFromList, with names taken from the dictionary's keys. The
        /// result can be read back with GetNamedDictionaryFromString.
        /// </summary>
        public static string GetNamedDataFromDictionary(this Dictionary<string, List<string>> data)
        {
            List<string> temp = new List<string>();
            foreach (string name in data.Keys)
            {
                temp.Add(name);
                temp.Add(data[name].Count.ToString());
                temp.AddRange(data[name]);
            }
            return StringUtilities.JoinByComma(temp);
        }

        /// <summary>
        /// Reads the name, count, items layout: each pass takes a name, parses the next token as a
        /// count and consumes that many items. Example: a,2,x,y,b,0 gives (a,[x,y]) and (b,[]). A
        /// count that is not an integer, or fewer tokens than promised, throws from int.Parse or
        /// the list indexer.
        /// </summary>
        public static List<CBPair<string, List<string>>> GetNamedListFromString(this string input)
        {
            List<CBPair<string, List<string>>> results = new List<CBPair<string, List<string>>>();
            List<string> temp = StringUtilities.SplitByComma(input);
            string currentName = string.Empty;
            int expectedCount = 0;
            int i = 0;
            while (i < temp.Count)
            {
                // expectedCount is reset to zero after every group, so this branch runs on each
                // pass and i advances by two plus the count.
                if (expectedCount == 0)
                {
                    CBPair<string, List<string>> current = new CBPair<string, List<string>>();
                    currentName = temp[i];
                    current.First = currentName;
                    current.Second = new List<string>();
                    ++i;
                    expectedCount = int.Parse(temp[i]);
                    ++i;
                    for (int c = 0; c < expectedCount; ++c)
                    {
                        current.Second.Add(temp[i]);
                        ++i;
                    }
                    results.Add(current);
                    expectedCount = 0;
                }
            }
            return results;
        }

        /// <summary>
        /// Same parsing as GetNamedListFromString but into a dictionary. results.Add throws
        /// ArgumentException when a name appears twice.
        /// </summary>
        public static Dictionary<string, List<string>> GetNamedDictionaryFromString(this string input)
        {
            Dictionary<string, List<string>> results = new Dictionary<string, List<string>>();
            List<string> temp = StringUtilities.SplitByComma(input);
            string currentName = string.Empty;
            int expectedCount = 0;
            int i = 0;
            while (i < temp.Count)
            {
                if (expectedCount == 0)
                {
                    List<string> lstCurrent = new List<string>();
                    currentName = temp[i];
                    results.Add(currentName, lstCurrent);
                    ++i;
                    expectedCount = int.Parse(temp[i]);
                    ++i;
                    for (int c = 0; c < expectedCount; ++c)
                    {
                        lstCurrent.Add(temp[i]);
                        ++i;
                    }
                    expectedCount = 0;
                }
            }
            return results;
        }

        /// <summary>
        /// Returns a new list with StringUtilities.GetProperName applied to each entry; the input
        /// list is not changed.
        /// </summary>
        public static List<string> MakeAllProperStrings(this List<string> inNames)
        {
            List<string> newList = new List<string>();
            foreach (string s in inNames)
            {
                newList.Add(StringUtilities.GetProperName(s));
            }
            return newList;
        }

        /// <summary>
        /// Same as MakeAllProperStrings, but using StringUtilities.GetFinalProperShortName.
        /// </summary>
        public static List<string> MakeAllProperShortStrings(this List<string> inNames)
        {
            List<string> newList = new List<string>();
            foreach (string s in inNames)
            {
                newList.Add(StringUtilities.GetFinalProperShortName(s));
            }
            return newList;
        }

        /// <summary>
        /// Collects the items as keys of a Dictionary, so equality follows T's default comparer and
        /// a null item throws ArgumentNullException. The keys are then copied into a new list.
        /// </summary>
        public static List<T> RemoveDuplicates<T>(this List<T> inList)
        {
            Dictionary<T, bool> vals = new Dictionary<T, bool>();
            foreach (T item in inList)
            {
                vals[item] = true;
            }
            List<T> newList = new List<T>();
            foreach (T item in vals.Keys)
            {
                newList.Add(item);
            }
            return newList;
        }

        /// <summary>
        /// Merges two comma-separated files with the same layout: two leading lines, a heading
        /// line, then one record per line. The original file's two leading lines are copied to the
        /// output unchanged, and the new file's are skipped. Records from both files are matched by
        /// MergePropertyData and written under a heading row that holds every column seen in any
        /// merged record.
        /// </summary>
        public static void MergeCVSData(this string origFile, string newInputFile, string outputResultFile, List<string> matchingFields)
        {
            List<string> lines = new List<string>();
            List<string> temp = File.ReadAllLines(origFile).ToList();
            lines.Add(temp[0]);
            lines.Add(temp[1]);
            // The third line holds the column names, so a file with fewer than three lines throws
            // here.
            List<string> names = StringUtilities.SplitByComma(temp[2]);
            List<Dictionary<string, string>> origRecords = new List<Dictionary<string, string>>();
            for (int i = 3; i < temp.Count; ++i)
            {
                var curDict = new Dictionary<string, string>();
                List<string> tempLine = StringUtilities.SplitByComma(temp[i], true);
                for (int z = 0; z < tempLine.Count; ++z)
                {
                    // Fields pair with headings by position. A row with more fields than headings
                    // throws, and a repeated heading makes Add throw.
                    curDict.Add(names[z], tempLine[z]);
                }
                origRecords.Add(curDict);
            }

            List<Dictionary<string, string>> newRecords = new List<Dictionary<string, string>>();
            temp = File.ReadAllLines(newInputFile).ToList();
            List<string> names1 = StringUtilities.SplitByComma(temp[2]);
            for (int i = 3; i < temp.Count; ++i)
            {
                var curDict = new Dictionary<string, string>();
                List<string> tempLine = StringUtilities.SplitByComma(temp[i], true);
                for (int z = 0; z < tempLine.Count; ++z)
                {
                    curDict.Add(names1[z], tempLine[z]);
                }
                newRecords.Add(curDict);
            }

            // Original rows come first in the result, followed by the new rows that matched none
            // of them.
            List<Dictionary<string, string>> finalResult = MergePropertyData(origRecords, newRecords, matchingFields);

            // Collects the union of column names across all merged records, because new records
            // can add columns the original lacked.
            Dictionary<string, string> headings = new Dictionary<string, string>();
            foreach (Dictionary<string, string> dict in finalResult)
            {
                foreach (string s in dict.Keys)
                {
                    headings[s] = s;
                }
            }
            List<string> sortedHeadings = new List<string>(headings.Keys);
            lines.Add(StringUtilities.JoinByComma(sortedHeadings));

            foreach (Dictionary<string, string> dict in finalResult)
            {
                List<string> contents = new List<string>();
                foreach (string h in sortedHeadings)
                {
                    // A record without a column writes an empty field, so every line keeps the
                    // heading's column count.
                    if (dict.ContainsKey(h))
                    {
                        contents.Add(dict[h]);
                    }
                    else
                    {
                        contents.Add(string.Empty);
                    }
                }
                lines.Add(StringUtilities.JoinByComma(contents));
            }

            File.WriteAllLines(outputResultFile, lines.ToArray());
        }

        /// <summary>
        /// Matches records on the lowercased values of matchingFields joined with commas, so Oak
        /// and OAK match. Each original record must have a GUID entry and every matching field, or
        /// the lookup throws. Example with matchingFields [Name]: original {GUID:g1, Name:Oak,
        /// Size:3} and new {Name:OAK, Size:"", Color:red} give {GUID:g1, Name:OAK, Size:3,
        /// Color:red}, because only non-empty new values overwrite.
        /// </summary>
        public static System.Collections.Generic.List<System.Collections.Generic.Dictionary<string, string>> MergePropertyData(this List<Dictionary<string, string>> origRecords, List<Dictionary<string, string>> newRecords, List<string> matchingFields)
        {
            // matchingDict maps a match key to a GUID, and mapping maps that GUID to its index in
            // orderedResults; together they find the result row for a match key. When two original
            // records share a match key, the later one receives the matches.
            Dictionary<string, string> matchingDict = new Dictionary<string, string>();
            List<Dictionary<string, string>> orderedResults = new List<Dictionary<string, string>>();
            Dictionary<string, int> mapping = new Dictionary<string, int>();
            int count = 0;
            foreach (Dictionary<string, string> dict in origRecords)
            {
                List<string> temp = new List<string>();
                foreach (string s in matchingFields)
                {
                    temp.Add(dict[s].ToLower());
                }
                matchingDict[StringUtilities.JoinByComma(temp)] = dict["GUID"];
                mapping[dict["GUID"]] = count++;
                // Copies each original record so that later overwrites do not touch the caller's
                // dictionaries.
                orderedResults.Add(new Dictionary<string, string>(dict));
            }
            foreach (Dictionary<string, string> dict in newRecords)
            {
                List<string> temp = new List<string>();
                foreach (string s in matchingFields)
                {
                    temp.Add(dict[s].ToLower());
                }
                if (matchingDict.ContainsKey(StringUtilities.JoinByComma(temp)))
                {
                    int index = mapping[matchingDict[StringUtilities.JoinByComma(temp)]];
                    foreach (string key in dict.Keys)
                    {
                        if (!string.IsNullOrEmpty(dict[key]))
                        {
                            orderedResults[index][key] = dict[key];
                        }
                    }
                }
                else
                {
                    Dictionary<string, string> curDict = new Dictionary<string, string>();
                    // An unmatched record gets a new lowercase GUID, which is also written into
                    // the caller's dictionary. Its match key is registered, so a later new record
                    // with the same key merges into this row.
                    dict["GUID"] = Guid.NewGuid().ToString().ToLower();
                    matchingDict[StringUtilities.JoinByComma(temp)] = dict["GUID"];
                    mapping[dict["GUID"]] = count++;                   
                    // Empty values are left out, so the added row carries only columns that had
                    // data.
                    foreach (string key in dict.Keys)
                    {
                        if (!string.IsNullOrEmpty(dict[key]))
                        {
                            curDict[key] = dict[key];
                        }
                    }
                    orderedResults.Add(curDict);
                }
            }
            return orderedResults;
        }
    }
}
