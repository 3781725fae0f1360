/*
 * Plain data and static helpers for a three-level outline of categories, entries and an entry's
 * members. Flatten turns the categories, a set of expanded keys and a filter text into the rows to
 * display, in natural order. Combine folds several visibility values into one, Toggled flips a
 * single value, and NaturalCompare does the sorting. The code holds no state, so callers keep the
 * expanded set and pass it in on every call.
 */
using System;
using System.Collections.Generic;

namespace Welvoro.CoolSim.Forms.Views
{
    // Plain data model behind an outline of objects grouped by category, kept free of any form.
    public sealed class OutlineEntry
    {
        public string Id;
        public string Name;
        public OutlineVisibility Visibility;

        /// <summary>
        /// Any entry with at least one member counts as a group and can be expanded.
        /// </summary>
        public bool IsGroup
        {
            get { return Members.Count > 0; }
        }

        public List<string> SelectIds = new List<string>();
        public List<OutlineEntry> Members = new List<OutlineEntry>();
    }

    public sealed class OutlineCategory
    {
        public string Key;
        public string Label;
        public List<OutlineEntry> Entries = new List<OutlineEntry>();
    }

    public sealed class OutlineRow
    {
        public OutlineRowKind Kind;
        public OutlineCategory Category;
        public OutlineEntry Entry;
        public int Count;
        public List<OutlineEntry> Entries;
        public bool Expandable;
        public bool Expanded;

        public int Depth
        {
            get { return (int)Kind; }
        }

        /// <summary>
        /// Category rows get a "category:" prefix, while entry and member rows return their
        /// Entry.Id; both kinds are looked up in the same expanded set.
        /// </summary>
        public string Key
        {
            get
            {
                if (Kind != OutlineRowKind.Category)
                {
                    return Entry.Id;
                }
                return Outline.CategoryKey(Category);
            }
        }
    }

    public static class Outline
    {
        public static string CategoryKey(OutlineCategory category)
        {
            return "category:" + category.Key;
        }

        // Turns the categories into the visible rows, sorted naturally. While a filter is set,
        // categories open by themselves and groups open when only their members match.
        public static List<OutlineRow> Flatten(IEnumerable<OutlineCategory> categories, ISet<string> expanded, string filter)
        {
            // Rows are added in display order, so the list index is the position on screen.
            List<OutlineRow> rows = new List<OutlineRow>();
            // A null, empty or whitespace filter turns filtering off; otherwise the filter is
            // trimmed and matched case-insensitively.
            bool filtering = !string.IsNullOrWhiteSpace(filter);
            string needle = filtering ? filter.Trim() : null;

            // Sorting a copy leaves the caller's sequence in its original order.
            List<OutlineCategory> sortedCategories = new List<OutlineCategory>(categories);
            sortedCategories.Sort((a, b) => NaturalCompare(a.Label, b.Label));

            foreach (OutlineCategory category in sortedCategories)
            {
                bool categoryMatches = filtering && Contains(category.Label, needle);
                List<OutlineEntry> entries = new List<OutlineEntry>();

                foreach (OutlineEntry entry in category.Entries)
                {
                    // A category whose label matches keeps all its entries; otherwise an entry is
                    // kept only if its own name or a member's name matches.
                    if (!filtering || categoryMatches || Matches(entry, needle))
                    {
                        entries.Add(entry);
                    }
                }

                // A category left with no entries gets no row, even without a filter.
                if (entries.Count == 0)
                {
                    continue;
                }

                entries.Sort((a, b) => NaturalCompare(a.Name, b.Name));

                OutlineRow categoryRow = new OutlineRow()
                {
                    Kind = OutlineRowKind.Category,
                    Category = category,
                    Count = entries.Count,
                    Entries = entries,
                    Expandable = true
                };
                // A filter forces every category open; otherwise its key must be in the expanded
                // set.
                categoryRow.Expanded = filtering || expanded.Contains(categoryRow.Key);
                rows.Add(categoryRow);

                if (!categoryRow.Expanded)
                {
                    continue;
                }

                foreach (OutlineEntry entry in entries)
                {
                    OutlineRow entryRow = new OutlineRow()
                    {
                        Kind = OutlineRowKind.Entry,
                        Category = category,
                        Entry = entry,
                        Count = entry.Members.Count,
                        Expandable = entry.IsGroup
                    };
                    // Example: filter "pump" with category "Cooling" holding entry "Loop A" with
                    // members "Pump 1" and "Valve": Loop A opens by itself and only Pump 1 is
                    // listed. If the entry name matched instead, the expanded set decides and all
                    // members are listed.
                    bool onlyMembersMatch = filtering && !categoryMatches && !Contains(entry.Name, needle);
                    entryRow.Expanded = entry.IsGroup && (onlyMembersMatch || expanded.Contains(entry.Id));
                    rows.Add(entryRow);

                    if (!entryRow.Expanded)
                    {
                        continue;
                    }

                    // Members are copied before sorting so the entry's own list is not reordered.
                    List<OutlineEntry> members = new List<OutlineEntry>(entry.Members);
                    members.Sort((a, b) => NaturalCompare(a.Name, b.Name));

                    foreach (OutlineEntry member in members)
                    {
                        if (!onlyMembersMatch || Contains(member.Name, needle))
                        {
                            rows.Add(new OutlineRow()
                            {
                                Kind = OutlineRowKind.Member,
                                Category = category,
                                Entry = member
                            });
                        }
                    }
                }
            }

            return rows;
        }

        /// <summary>
        /// Searches one level only: the entry's name and its direct members' names.
        /// </summary>
        private static bool Matches(OutlineEntry entry, string needle)
        {
            if (Contains(entry.Name, needle))
            {
                return true;
            }

            foreach (OutlineEntry member in entry.Members)
            {
                if (Contains(member.Name, needle))
                {
                    return true;
                }
            }

            return false;
        }

        private static bool Contains(string text, string needle)
        {
            // A null name never matches.
            return text != null && text.IndexOf(needle, StringComparison.OrdinalIgnoreCase) >= 0;
        }

        // Any visible part makes the whole visible; all hidden parts make it hidden; anything else is ghosted.
        public static OutlineVisibility Combine(IEnumerable<OutlineVisibility> parts)
        {
            // Returns at the first Visible part. Example: Hidden and Ghosted give Ghosted, two
            // Hidden give Hidden, and no parts at all give Visible.
            bool anyPart = false;
            bool allHidden = true;

            foreach (OutlineVisibility part in parts)
            {
                anyPart = true;

                if (part == OutlineVisibility.Visible)
                {
                    return OutlineVisibility.Visible;
                }

                if (part != OutlineVisibility.Hidden)
                {
                    allHidden = false;
                }
            }

            if (!anyPart)
            {
                return OutlineVisibility.Visible;
            }

            if (!allHidden)
            {
                return OutlineVisibility.Ghosted;
            }

            return OutlineVisibility.Hidden;
        }

        public static OutlineVisibility Toggled(OutlineVisibility current)
        {
            // Any value other than Visible, including Ghosted, turns Visible; Visible turns
            // Hidden.
            if (current != OutlineVisibility.Visible)
            {
                return OutlineVisibility.Visible;
            }
            return OutlineVisibility.Hidden;
        }

        // Case-insensitive comparison that orders runs of digits by their numeric value.
        public static int NaturalCompare(string a, string b)
        {
            if (a == null || b == null)
            {
                // CompareOrdinal orders null before any string.
                return string.CompareOrdinal(a, b);
            }

            int indexA = 0;
            int indexB = 0;

            while (indexA < a.Length && indexB < b.Length)
            {
                if (char.IsDigit(a[indexA]) && char.IsDigit(b[indexB]))
                {
                    int startA = indexA;
                    int startB = indexB;

                    // Leading zeros are skipped, so a longer run of significant digits is the
                    // larger number. Example: "file10" against "file9" compares run lengths 2 and
                    // 1, so "file9" sorts first.
                    while (startA < a.Length && a[startA] == '0')
                    {
                        startA++;
                    }
                    while (startB < b.Length && b[startB] == '0')
                    {
                        startB++;
                    }

                    int endA = startA;
                    int endB = startB;

                    while (endA < a.Length && char.IsDigit(a[endA]))
                    {
                        endA++;
                    }
                    while (endB < b.Length && char.IsDigit(b[endB]))
                    {
                        endB++;
                    }

                    int lengthOrder = (endA - startA).CompareTo(endB - startB);
                    if (lengthOrder != 0)
                    {
                        return lengthOrder;
                    }

                    // Runs of equal length are compared character by character, which for ASCII
                    // digits follows numeric order.
                    int digitOrder = string.CompareOrdinal(a, startA, b, startB, endA - startA);
                    if (digitOrder != 0)
                    {
                        return digitOrder;
                    }

                    indexA = endA;
                    indexB = endB;
                }
                else
                {
                    int charOrder = char.ToUpperInvariant(a[indexA]).CompareTo(char.ToUpperInvariant(b[indexB]));
                    if (charOrder != 0)
                    {
                        return charOrder;
                    }

                    indexA++;
                    indexB++;
                }
            }

            // A shorter remainder sorts first. When the remainders are equal, the whole-string
            // ordinal compare breaks the tie, so "a07" sorts before "a7" and "ABC" before "abc",
            // and only identical strings return zero.
            int remainingOrder = (a.Length - indexA).CompareTo(b.Length - indexB);
            if (remainingOrder == 0)
            {
                return string.CompareOrdinal(a, b);
            }
            return remainingOrder;
        }
    }
}
