/*
 * Maps registered preference groups and items to the text a user sees, and arranges the visible
 * settings into dialog pages. Each lookup keys on a "group/item" string built by key(). When a
 * setting has no entry, Label falls back to the registered item name, while Hint and ChoiceLabels
 * return null. Plan keeps the visible groups in their first-seen order, removes dropped groups and
 * hidden items, and then walks s_layout page by page. Groups that s_layout never names get a page
 * of their own, inserted just before the Advanced page. add leaves out empty sections and pages,
 * so every page Plan returns has at least one section.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>
    /// The way the user sees preference settings. Anything left out keeps the name it was
    /// registered under.
    /// </summary>
    public static class PreferenceText
    {
        /// <summary>
        /// Used as a page title and also as a group name in s_layout. Plan compares page titles
        /// with it to decide where pages for unplaced groups go.
        /// </summary>
        private const string AdvancedTitle = "Advanced";

        #region Page plan

        /// <summary>
        /// One planned section of a page. When Items is set, the section shows only those items, in
        /// that order. When Items is null, the section shows the group's remaining items, meaning
        /// those that no Items list anywhere in s_layout claims. For example, "General::Units"
        /// appears twice: the first slot takes "Default Unit System" and "Force Default Units", and
        /// the captioned second slot takes every other item in that group.
        /// </summary>
        private sealed class Slot
        {
            public string Group;
            public string Caption;
            /// <summary>
            /// Non-null Items also feed the named map in Plan. That map is how a null-Items slot of
            /// the same group knows which items to leave out.
            /// </summary>
            public string[] Items;
        }

        /// <summary>
        /// Pages in the order a user scans for a setting rather than in the order the
        /// settings were registered; each section carries its group so an editor can
        /// still be told which settings belong to its page.
        /// </summary>
        private static readonly (string Title, Slot[] Slots)[] s_layout = new[]
        {
            ("Account",       new[] { new Slot { Group = "Authentication" } }),
            ("General",       new[] { new Slot { Group = "General" },
                                      new Slot { Group = "Advanced::Session", Caption = "Session files", Items = new[] { "Days To Recycle" } },
                                      new Slot { Group = "File::Recent List", Caption = "Recent models" },
                                      new Slot { Group = "File::Recent Import List", Caption = "Recent imports" } }),
            ("Units",         new[] { new Slot { Group = "General::Units", Items = new[] { "Default Unit System", "Force Default Units" } },
                                      new Slot { Group = "General::Units", Caption = "Unit for each quantity" } }),
            ("Graphics",      new[] { new Slot { Group = "Graphics" },
                                      new Slot { Group = "Advanced::LoadTime" } }),
            ("Snapping",      new[] { new Slot { Group = "Graphics::Snap" },
                                      new Slot { Group = "Advanced::Snapping Parameter", Caption = "Closing gaps" } }),
            ("Object names",  new[] { new Slot { Group = "Graphics::Default Naming" } }),
            (AdvancedTitle,   new[] { new Slot { Group = "Advanced::Beta" },
                                      new Slot { Group = "Suplemental Cooler" },
                                      new Slot { Group = "Advanced::Report in Chinese" },
                                      new Slot { Group = "Advanced::3D File Format" },
                                      new Slot { Group = "Advanced::Session" },
                                      // The Advanced group's own settings.
                                      new Slot { Group = AdvancedTitle },
                                      new Slot { Group = "Debug", Caption = "Debugging" } }),
        };

        // Groups kept out of the dialog.
        private static readonly HashSet<string> s_dropped = new HashSet<string>
            {
            "Graphics::Mouse Buttons",
            "Advanced::New Report",
        };

        #endregion

        #region Names and words

        /// <summary>
        /// Applied to item names by Label's fallback, and to the last segment of a group name when
        /// Plan titles a page for an unplaced group.
        /// </summary>
        private static readonly Dictionary<string, string> s_displayNames = new Dictionary<string, string>
        {
            // The registered name is a typo.
            { "Suplemental Cooler", "Supplemental Cooler" },
            { "LoadTime", "Load Time" },
        };

        /// <summary>
        /// Keys include the group, so the same item name under two groups needs two entries, as
        /// "Clear All On Restart" has for both recent lists.
        /// </summary>
        private static readonly Dictionary<string, string> s_labels = new Dictionary<string, string>
        {
            { "Authentication/CSF Key 1", "User name" },
            { "Authentication/CSF Key 2", "Password" },
            { "General/Working Directory", "Working folder" },
            { "General/CoolSim Library Path", "CoolSim library folder" },
            { "General/User Library Path", "Your library folder" },
            { "General/Open Editor On Drag", "Open the editor after dropping an object" },
            { "General/Keep Editors Synchronized", "Keep editors synchronized" },
            { "General/Object Insert Position", "Insert point" },
            { "Advanced::Session/Days To Recycle", "Delete session folders after (days)" },
            { "Advanced::Session/Admin", "Administrator mode" },
            { "File::Recent List/Clear All On Restart", "Clear the list at next start" },
            { "File::Recent List/Max Number Of Recent Items", "Models listed" },
            { "File::Recent Import List/Clear All On Restart", "Clear the list at next start" },
            { "File::Recent Import List/Max Number Of Recent Items", "Imports listed" },
            { "General::Units/Default Unit System", "Unit system" },
            { "General::Units/Force Default Units", "Show every value in these units" },
            { "Graphics/Antialiasing Samples", "Antialiasing samples" },
            { "Graphics/Show Object Names", "Show object names in the 3D view" },
            { "Advanced::LoadTime/Optimize load time", "Open large models faster" },
            { "Graphics::Snap/Use Automatic Snap", "Snap objects to a grid" },
            { "Graphics::Snap/Snap To Precision X", "Step along X" },
            { "Graphics::Snap/Snap To Precision Y", "Step along Y" },
            { "Graphics::Snap/Snap To Precision Z", "Step along Z" },
            { "Advanced::Snapping Parameter/Snapping Value (in Ft)", "Close gaps narrower than (ft)" },
            { "Graphics::Default Naming/Use Custom Naming", "Number names with the pattern below" },
            { "Graphics::Default Naming/Force Upper Case", "Upper-case names" },
            { "Graphics::Default Naming/Start At Zero", "Start numbering at 0" },
            { "Graphics::Default Naming/Remove Spaces", "Remove spaces from names" },
            { "Graphics::Default Naming/Regular Expression Match", "Name pattern" },
            { "Graphics::Default Naming/Format", "Name format" },
            { "Advanced::Beta/Beta Mode", "Beta mode" },
            { "Advanced::Beta/Alpha Mode", "Alpha mode" },
            { "Suplemental Cooler/Suplemental Cooler", "Show the Supplemental Cooler button (after restart)" },
            { "Advanced::Report in Chinese/Report in Chinese", "Write reports in Chinese" },
            { "Debug/Debug Mode", "Debug mode" },
            { "Debug/GUI Debug Mode", "GUI debug mode" },
            { "Debug/GUI Layout Debug Mode", "GUI layout debug mode" },
            { "Debug/Graphics Debug Mode", "Graphics debug mode" },
            { "Debug/Disable Timers", "Disable timers" },
            { "Debug/Status Bar Diagnostics", "Status bar diagnostics" },
            { "Debug/Dock Monitors", "Dock monitors" },
            { "Debug/View RSF Script Output", "View RSF script output" },
            { "Debug/GUI Layout Color Type", "GUI layout color type" },
        };

        // What the value actually does.
        private static readonly Dictionary<string, string> s_hints = new Dictionary<string, string>
        {
            { "Authentication/CSF Key 2", "The CoolSim account jobs are submitted under: the same user name and password as the sign-in window." },
            { "General/Object Insert Position", "The point of a dropped or pasted object that lands under the cursor." },
            { "Advanced::Session/Days To Recycle", "CoolSim keeps working copies of open models under Sessions in the working folder, and deletes ones older than this when it closes." },
            { "General::Units/Force Default Units", "Off: each value keeps the unit chosen for it in its editor." },
            { "Advanced::Snapping Parameter/Snapping Value (in Ft)", "A rack row or velocity inlet/outlet closer than this to a neighbor slides over to touch it. 0 turns this off." },
            { "Graphics::Default Naming/Format", "{0} is the object's base name, {1} its number." },
            { "Advanced::LoadTime/Optimize load time", "Skips airflow arrows and vent faces while a model opens; each object gets them when it next redraws." },
        };

        // Named choices instead of a number.
        private static readonly Dictionary<string, string> s_choiceLabels = new Dictionary<string, string>
        {
            { "General/Object Insert Position", "Center,Top-left corner,Left middle,Bottom-left corner,Top middle,Bottom middle,Top-right corner,Right middle,Bottom-right corner" },
        };

        // A name missing here reads as the name it always had.
        private static readonly Dictionary<string, string> s_quantityLabels = new Dictionary<string, string>
        {
            { "LengthRackSpacing", "Rack spacing" },
        };

        // Not for the user to change.
        private static readonly HashSet<string> s_hidden = new HashSet<string>
        {
            "Graphics::Snap/Snap Start Offset X",
            "Graphics::Snap/Snap Start Offset Y",
            "Graphics::Snap/Snap Start Offset Z",
            "Advanced::Session/Location",
        };

        // Values shown masked.
        private static readonly HashSet<string> s_secret = new HashSet<string>
        {
            "Authentication/CSF Key 2",
        };

        #endregion

        #region Lookups

        public static string DisplayName(string name)
        {
            // The null check comes first because Dictionary.TryGetValue throws on a null key. A
            // null name comes back as null.
            return name != null && s_displayNames.TryGetValue(name, out string shown) ? shown : name;
        }

        public static string Label(string group, string item)
        {
            // key() never yields null, so the lookup is safe for any input. For example,
            // ("Graphics", "Show Object Names") gives "Show object names in the 3D view", while an
            // item with no entry, such as ("Graphics", "Foo"), gives DisplayName("Foo"), which is
            // "Foo".
            return s_labels.TryGetValue(key(group, item), out string label) ? label : DisplayName(item);
        }

        public static string Hint(string group, string item)
        {
            // The out variable is left null on a miss, so callers get null for settings that have
            // no hint.
            s_hints.TryGetValue(key(group, item), out string hint);
            return hint;
        }

        public static string ChoiceLabels(string group, string item)
        {
            // The result is a single comma-separated string of names, or null when the setting has
            // no named choices.
            s_choiceLabels.TryGetValue(key(group, item), out string labels);
            return labels;
        }

        public static bool Hidden(string group, string item)
        {
            // Any item whose name starts with "Recent File " in any group starting with "File::"
            // is hidden, besides the exact keys in s_hidden. The "?." with "== true" makes a null
            // group or item count as no match instead of throwing. Both comparisons are ordinal,
            // so they are case-sensitive.
            return (item?.StartsWith("Recent File ", StringComparison.Ordinal) == true
                       && group?.StartsWith("File::", StringComparison.Ordinal) == true)
                   || s_hidden.Contains(key(group, item));
        }

        public static bool Secret(string group, string item)
        {
            // Only an exact "group/item" match counts as secret.
            return s_secret.Contains(key(group, item));
        }

        public static string QuantityLabel(string shown)
        {
            // Keyed by the quantity name alone, with no group. A null name or a missing entry
            // returns the input unchanged.
            return shown != null && s_quantityLabels.TryGetValue(shown, out string label) ? label : shown;
        }

        private static string lastSegment(string group)
        {
            // The group must not be null. Plan skips null keys before it ever reaches this call.
            int index = group.LastIndexOf("::", StringComparison.Ordinal);
            // Keeps the text after the last "::": "Advanced::Beta" gives "Beta", and a group with
            // no "::", such as "Debug", comes back whole.
            return index < 0 ? group : group.Substring(index + 2);
        }

        #endregion

        #region Planning

        /// <summary>
        /// Output of Plan. Group keeps the registered group key, which is what Label, Hint and the
        /// other lookups need, while Items lists the item names in display order.
        /// </summary>
        public sealed class Section
        {
            public string Group;
            public string Caption;
            public List<string> Items = new List<string>();
        }

        /// <summary>
        /// Name is set by add to the first section's group. Title is the layout title or, for an
        /// unplaced group, its display name.
        /// </summary>
        public sealed class Page
        {
            public string Title;
            public string Name;
            public List<Section> Sections = new List<Section>();
        }

        /// <summary>
        /// Arranges visible settings into pages. Groups the layout does not place get pages
        /// of their own before Advanced, in the group list's order.
        /// </summary>
        public static List<Page> Plan(IList<KeyValuePair<string, List<string>>> visibleGroups)
        {
            // shown holds each visible group's surviving items. order records groups in first-seen
            // order, which later fixes the order of the extra pages.
            var shown = new Dictionary<string, List<string>>();
            var order = new List<string>();
            foreach (var group in visibleGroups)
            {
                // Null keys, groups in s_dropped and repeated keys are skipped, so the first entry
                // for a group wins.
                if (group.Key == null || s_dropped.Contains(group.Key) || shown.ContainsKey(group.Key))
                {
                    continue;
                }
                // A null item list counts as empty. A group whose items are all hidden stays in
                // shown with an empty list, and add later omits it.
                shown[group.Key] = (group.Value ?? new List<string>()).Where(item => !Hidden(group.Key, item)).ToList();
                order.Add(group.Key);
            }

            // Which items a group is ever split into, so its whole-group slot still
            // shows the ones nothing explicit claimed rather than staying unplaced.
            var named = new Dictionary<string, HashSet<string>>();
            // Builds, for each group, the union of every Items list that names it. This gives
            // "General::Units" the two unit settings and "Advanced::Session" "Days To Recycle".
            foreach (var planned in s_layout)
            {
                foreach (var slot in planned.Slots)
                {
                    if (slot.Items != null)
                    {
                        if (!named.TryGetValue(slot.Group, out var taken))
                        {
                            taken = new HashSet<string>();
                            named[slot.Group] = taken;
                        }
                        taken.UnionWith(slot.Items);
                    }
                }
            }

            // Every group that s_layout mentions counts as placed, even if it is not visible now.
            // Such a group therefore never gets an extra page of its own.
            var placed = new HashSet<string>(s_layout.SelectMany(page => page.Slots).Select(slot => slot.Group));
            var pages = new List<Page>();
            // Pages come out in s_layout order. A layout page with nothing visible is dropped
            // inside add.
            foreach (var planned in s_layout)
            {
                // Just before the Advanced page, each visible unplaced group becomes its own
                // one-section page. A hypothetical "File::Export" would get the title "Export".
                if (planned.Title == AdvancedTitle)
                {
                    foreach (string group in order.Where(g => !placed.Contains(g)))
                    {
                        add(pages, DisplayName(lastSegment(group)), new[] { new Slot { Group = group } }, shown, named);
                    }
                }
                // Every layout page goes through add, including Advanced after the extra pages.
                add(pages, planned.Title, planned.Slots, shown, named);
            }
            return pages;
        }

        /// <summary>
        /// Builds one page from the given slots and appends it only if at least one section has
        /// items.
        /// </summary>
        private static void add(List<Page> pages, string title, Slot[] slots, Dictionary<string, List<string>> shown, Dictionary<string, HashSet<string>> named)
        {
            var page = new Page { Title = title };
            foreach (var slot in slots)
            {
                // Slots whose group is absent from shown are skipped: groups that are not visible,
                // were dropped, or had a null key.
                if (!shown.TryGetValue(slot.Group, out var items))
                {
                    continue;
                }
                List<string> chosen;
                if (slot.Items != null)
                {
                    // Keeps the slot's listed items that survived filtering, in the slot's order.
                    // Listed names that are missing or hidden are silently left out.
                    chosen = slot.Items.Where(items.Contains).ToList();
                }
                else
                {
                    named.TryGetValue(slot.Group, out var taken);
                    // taken is null when no slot lists items for this group, and then every
                    // visible item stays. Otherwise claimed items are removed and the rest keep
                    // the group's order.
                    chosen = items.Where(item => taken == null || !taken.Contains(item)).ToList();
                }
                // An empty selection adds no section, so a page can lose a section without losing
                // its other ones.
                if (chosen.Count > 0)
                {
                    page.Sections.Add(new Section { Group = slot.Group, Caption = slot.Caption, Items = chosen });
                }
            }
            if (page.Sections.Count > 0)
            {
                // Name comes from the first non-empty section, not from the layout title.
                page.Name = page.Sections[0].Group;
                pages.Add(page);
            }
        }

        private static string key(string group, string item)
        {
            // The "/" joins the group and item into the keys used by every lookup table. A null
            // part becomes an empty string, so the result is never null.
            return group + "/" + item;
        }

        #endregion
    }
}
