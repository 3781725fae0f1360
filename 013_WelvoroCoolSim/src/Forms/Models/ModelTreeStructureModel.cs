/*
 * Builds the model-tree outline for the active geometry document and keeps it in step with the
 * viewport. build walks the geometric root and makes one OutlineEntry for each piece of geometry
 * whose Type has a category key; listedFor maps racks, tiles and duct parts to their row or root
 * duct. It then adds one entry for each non-empty geometry group, and sendOutline sends the result
 * to the view as an "Outline" event. The view's commands arrive in HandleCommandEvent.
 * PollSelection compares the document, its root's ChildGeometries and the viewport selection with
 * snapshots taken at the last build, and sends a full outline, a "Visibility" update or a
 * "Selection" update as needed.
 */
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Commands;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Views;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Commands;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Setup;
using System;
using System.Collections.Generic;

namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// Every lookup map below is replaced as a whole by build, so an id found in one map is only
    /// meaningful until the next rebuild.
    /// </summary>
    internal class ModelTreeStructureModel : ModelBase
    {
        // Groups are not listed per class like every other type: they live
        // in the document's GeometryGroupContainer.
        private const string GroupKey = "GeometryGroup";

        /// <summary>
        /// Maps a geometry Type string to the category key its entry is filed under. A Type missing
        /// here is not listed by walk, but its children are still visited.
        /// </summary>
        private static readonly Dictionary<string, string> s_categoryKeys = new()
        {
            { "Baffle", "Baffle" },
            { "Chiller", "Chiller" },
            { "CoolingTower", "CoolingTower" },
            { "Crac", "Crac" },
            { "Cutout", "Cutout" },
            { "CylindricalBlock", "CylindricalBlock" },
            // Ducts and diffusers are one category.
            { "Diffuser", "NewDuct" },
            { "Grill", "Grill" },
            { "InletsOutlets", "InletsOutlets" },
            { "IrregularPolygonBlock", "RegularPolygonBlock" },
            { "NewDuct", "NewDuct" },
            { "PDU", "PDU" },
            { "Pump", "Pump" },
            { "RackRow", "RackRow" },
            { "RectangularBlock", "RectangularBlock" },
            { "RegularPolygonBlock", "RegularPolygonBlock" },
            { "Sensor", "Sensor" },
            { "SupplementalCooler", "SupplementalCooler" },
            { "TileRow", "TileRow" },
            { "VelocityIO", "VelocityIO" }
        };

        /// <summary>
        /// Heading for each category key; category falls back to the key itself when no label
        /// exists.
        /// </summary>
        private static readonly Dictionary<string, string> s_categoryLabels = new()
        {
            { "Baffle", "Baffles" },
            { "Chiller", "Chillers" },
            { "CoolingTower", "Cooling Towers" },
            { "Crac", "CRACs" },
            { "Cutout", "Cable Cutouts" },
            { "CylindricalBlock", "Cylindrical Blocks" },
            { GroupKey, "Groups" },
            { "Grill", "Grilles" },
            { "InletsOutlets", "Inlets/Outlets" },
            { "NewDuct", "Ducts" },
            { "PDU", "HDUs" },
            { "Pump", "Pumps" },
            { "RackRow", "Rack Rows" },
            { "RectangularBlock", "Rectangular Blocks" },
            { "RegularPolygonBlock", "Polygon Blocks" },
            { "Sensor", "Sensors" },
            { "SupplementalCooler", "Supplemental Coolers" },
            { "TileRow", "Perforated Tile Rows" },
            { "VelocityIO", "Velocity Inlets/Outlets" }
        };

        /// <summary>
        /// Document the current maps were built from; pollSelection compares it by reference to
        /// spot a document switch.
        /// </summary>
        private IGeometryDocument m_document;
        /// <summary>
        /// ChildGeometries of the geometric root at the last build; a different value on a poll
        /// triggers a rebuild.
        /// </summary>
        private string m_rootChildren;

        private List<OutlineCategory> m_categories = new();
        private Dictionary<string, OutlineEntry> m_entries = new();
        private Dictionary<string, List<IGeometryComm>> m_parts = new();
        private Dictionary<string, IGeometryComm> m_objects = new();
        /// <summary>
        /// Every entry Id and select id from the last build, used to tell whether a selected id
        /// belongs to the outline.
        /// </summary>
        private HashSet<string> m_known = new();
        /// <summary>
        /// Selected ids that were still unknown after a rebuild. This set is kept across rebuilds,
        /// so the same id does not cause a rebuild on every poll.
        /// </summary>
        private HashSet<string> m_ignored = new();
        /// <summary>
        /// Selection last sent or caused by this model; a poll only fires "Selection" when the
        /// viewport differs from it.
        /// </summary>
        private HashSet<string> m_lastSelection = new();

        public ModelTreeStructureModel(ICommContext context) : base(context) { }

        /// <summary>
        /// The first outline is built on load; afterwards the view drives updates through commands.
        /// </summary>
        public override void Load()
        {
            sendOutline();
        }

        /// <summary>
        /// Command names not listed here are ignored. The Data values are cast directly, so a
        /// payload of the wrong type throws.
        /// </summary>
        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            switch (args.CommandName)
            {
                case "RefreshModelTree": sendOutline(); break;
                case "PollSelection":    pollSelection(); break;
                case "SelectItems":      selectItems((List<string>)args.Data["Ids"]); break;
                case "OpenEditor":       openEditor((string)args.Data["Id"], args); break;
                case "SetVisibility":    setVisibility((List<string>)args.Data["Ids"],
                                             (OutlineVisibility)args.Data["State"], args); break;
            }
        }

        /// <summary>
        /// Returns the session's active root document as a geometry document, or null when there is
        /// none or it is another kind of document.
        /// </summary>
        private IGeometryDocument currentDocument()
        {
            // If the session has no root, the document already held by Context is kept.
            var root = Context.CurrentApplication?.Session?.CurrentContext?.CurrentRootDocument;
            // The outline covers one document at a time: the one activated last.
            if (root != null && !ReferenceEquals(root, Context.CurrentRootDocument))
            {
                // The context's document and package are moved together so later lookups through
                // Context target the same document as the outline.
                Context.CurrentRootDocument = root;
                Context.CurrentDocument = root;
                Context.CurrentPackage = Context.CurrentApplication.Session.CurrentContext.CurrentPackage;
            }
            // The cast yields null for a root that is not an IGeometryDocument, which build treats
            // as having no document.
            return Context.CurrentRootDocument as IGeometryDocument;
        }

        /// <summary>
        /// The selection snapshot is taken right after the rebuild, so the next poll only reports
        /// later changes.
        /// </summary>
        private void sendOutline()
        {
            build();
            m_lastSelection = currentSelection();
            FireModelPropertyChanged(this, CreateCommandEventArgs("Outline", new Dictionary<string, object>
            {
                { "Categories", m_categories },
                { "Selected", new HashSet<string>(m_lastSelection) },
                { "HasDocument", m_document != null }
            }));
        }

        /// <summary>
        /// The maps are cleared before the null check, so with no document the view receives an
        /// empty outline and HasDocument false.
        /// </summary>
        private void build()
        {
            m_document = currentDocument();
            GeometryDocument = m_document;

            m_categories = new List<OutlineCategory>();
            m_entries = new Dictionary<string, OutlineEntry>();
            m_parts = new Dictionary<string, List<IGeometryComm>>();
            m_objects = new Dictionary<string, IGeometryComm>();
            m_known = new HashSet<string>();
            m_rootChildren = null;

            if (m_document == null)
                return;

            var categories = new Dictionary<string, OutlineCategory>();
            var root = m_document.GetGeometricRoot(Context);
            if (root != null)
            {
                m_rootChildren = root.ChildGeometries;
                // walk must run before the groups are added: addGroup reuses entries already in
                // m_entries, so a group member listed in a category shares the same entry object.
                walk(root, categories);
            }
            foreach (var group in groups())
                addGroup(group, categories);
            m_categories.AddRange(categories.Values);

            // Collected last so it also covers group entries and members that exist only inside a
            // group.
            foreach (var entry in m_entries.Values)
            {
                m_known.Add(entry.Id);
                m_known.UnionWith(entry.SelectIds);
            }
        }

        /// <summary>
        /// Recursive depth-first walk of the geometry children. Entries are keyed by the GUID of
        /// the listed object, so several racks of one row add the row only once.
        /// </summary>
        private void walk(IGeometryComm parent, Dictionary<string, OutlineCategory> categories)
        {
            foreach (var child in parent.GetAllGeometryChildren(Context))
            {
                // ServerBase children are skipped entirely, including their subtrees.
                if (child is null || (child is ServerBase))
                    continue;

                if (s_categoryKeys.TryGetValue(child.Type, out var key))
                {
                    var listed = listedFor(child);
                    if (listed != null && !m_entries.ContainsKey(listed.GUID))
                        category(categories, key).Entries.Add(createEntry(listed));
                }

                // Ducts are not descended into: createEntry already adds a duct's children to its
                // select ids.
                if (!(child is NewDuct))
                    walk(child, categories);
            }
        }

        // What the tree shows for a piece of geometry: racks and tiles list their row, duct parts their root duct.
        private IGeometryComm listedFor(IGeometryComm geom)
        {
            switch (geom)
            {
                case Rack _:
                case Tile _:    return geom.GetGeometryParent(Context);
                case NewDuct duct: return duct.GetRootDuct(duct, Context);
                case Diffuser _:
                {
                    var duct = geom.GetGeometryParent(Context) as NewDuct;
                    return duct == null ? geom : duct.GetRootDuct(duct, Context);
                }
                default:        return geom;
            }
        }

        /// <summary>
        /// Builds and registers one entry. m_parts holds the objects whose visibility defines the
        /// entry, and SelectIds holds the ids that clicking the entry selects.
        /// </summary>
        private OutlineEntry createEntry(IGeometryComm geom)
        {
            var entry = new OutlineEntry { Id = geom.GUID, Name = geom.Name };
            var parts = new List<IGeometryComm>();

            switch (geom)
            {
                // For a row, the parts are its non-null children. An empty row has no parts and
                // selects only itself, so its visibility comes from an empty list.
                case RackRow _:
                case TileRow _:
                    foreach (var item in geom.GetAllGeometryChildren(Context))
                        if (item != null)
                        {
                            parts.Add(item);
                            entry.SelectIds.Add(item.GUID);
                        }
                    // A row with nothing inside still selects itself.
                    if (entry.SelectIds.Count == 0)
                        entry.SelectIds.Add(geom.GUID);
                    break;
                // A duct's own visibility stands for the whole duct, while selecting it also
                // selects every child.
                case NewDuct _:
                    parts.Add(geom);
                    entry.SelectIds.Add(geom.GUID);
                    foreach (var item in geom.GetAllGeometryChildren(Context))
                        if (item != null)
                            entry.SelectIds.Add(item.GUID);
                    break;
                default:
                    parts.Add(geom);
                    entry.SelectIds.Add(geom.GUID);
                    break;
            }

            // Registering overwrites any earlier entry with the same Id.
            m_parts[entry.Id] = parts;
            m_objects[entry.Id] = geom;
            entry.Visibility = visibilityOf(parts);
            m_entries[entry.Id] = entry;
            return entry;
        }

        /// <summary>
        /// A group becomes one entry whose members are the listed entries of its items. For
        /// example, two racks in the same row give a single row member, because the second
        /// listedFor result fails added.Add.
        /// </summary>
        private void addGroup(IGeometryGroup group, Dictionary<string, OutlineCategory> categories)
        {
            var cluster = (IGeometryComm)group;
            var entry = new OutlineEntry { Id = cluster.GUID, Name = cluster.Name };
            var added = new HashSet<string>();

            foreach (var item in group.GetAllItems())
            {
                // Items are resolved through their DataPath; items that no longer resolve are
                // skipped.
                var target = m_document.FindObject<IGeometryComm>(item.DataPath.Value, Context);
                var listed = target == null ? null : listedFor(target);
                if (listed == null || !added.Add(listed.GUID))
                    continue;

                // A member not found by walk gets its own entry here, but it is not placed in any
                // category.
                if (!m_entries.TryGetValue(listed.GUID, out var member))
                    member = createEntry(listed);
                entry.Members.Add(member);
                entry.SelectIds.AddRange(member.SelectIds);
            }

            // Groups with no resolvable members are left out of the tree and of m_entries.
            if (entry.Members.Count == 0)
                return;

            // A group has no m_parts entry; its state is always derived from its members' states.
            entry.Visibility = Outline.Combine(memberStates(entry));
            m_entries[entry.Id] = entry;
            m_objects[entry.Id] = cluster;
            category(categories, GroupKey).Entries.Add(entry);
        }

        private static IEnumerable<OutlineVisibility> memberStates(OutlineEntry group)
        {
            foreach (var member in group.Members)
                yield return member.Visibility;
        }

        /// <summary>
        /// Returns the category for a key, creating and registering it on first use.
        /// </summary>
        private OutlineCategory category(Dictionary<string, OutlineCategory> categories, string key)
        {
            if (!categories.TryGetValue(key, out var category))
            {
                category = new OutlineCategory
                {
                    Key = key,
                    Label = s_categoryLabels.TryGetValue(key, out var label) ? label : key
                };
                categories.Add(key, category);
            }
            return category;
        }

        /// <summary>
        /// Only the first GeometryGroupContainer child is read; if it is not an IContainerComm, no
        /// groups are listed.
        /// </summary>
        private IEnumerable<IGeometryGroup> groups()
        {
            var containers = m_document.GetCommChildrenByType("GeometryGroupContainer", false);
            if (containers.Count == 0)
                yield break;
            if (!(containers[0] is IContainerComm container))
                yield break;
            foreach (var item in container)
                if (item is IGeometryGroup group)
                    yield return group;
        }

        /// <summary>
        /// Hidden takes precedence over the alpha check. The small tolerance keeps an alpha stored
        /// as 0.3 plus rounding error on the ghosted side. For example, 0.3 gives Ghosted and 0.31
        /// gives Visible.
        /// </summary>
        private static OutlineVisibility visibilityOf(IGeometryComm geom)
        {
            if (!geom.IsGeometryVisible)
                return OutlineVisibility.Hidden;
            return geom.Color.A.Value <= 0.3 + 0.000001 ? OutlineVisibility.Ghosted : OutlineVisibility.Visible;
        }

        private static OutlineVisibility visibilityOf(List<IGeometryComm> parts)
        {
            var states = new List<OutlineVisibility>(parts.Count);
            foreach (var part in parts)
                states.Add(visibilityOf(part));
            return Outline.Combine(states);
        }

        // Cheap sweep run in the poll: nothing is sent while every value is unchanged.
        private bool refreshState(out bool renamed)
        {
            // Updates names and states in place without rebuilding, and reports whether anything
            // differs from what was sent before.
            var changed = false;
            renamed = false;

            foreach (var entry in m_entries.Values)
            {
                if (m_objects.TryGetValue(entry.Id, out var geom) && geom.Name != entry.Name)
                {
                    entry.Name = geom.Name;
                    renamed = true;
                }

                if (m_parts.TryGetValue(entry.Id, out var parts))
                {
                    var state = visibilityOf(parts);
                    changed |= state != entry.Visibility;
                    entry.Visibility = state;
                }
            }
            // Groups are recomputed in a second pass, after every member has been refreshed in the
            // first pass, so a group never combines stale member states.
            foreach (var entry in m_entries.Values)
                if (entry.IsGroup)
                {
                    var state = Outline.Combine(memberStates(entry));
                    changed |= state != entry.Visibility;
                    entry.Visibility = state;
                }

            return changed || renamed;
        }

        /// <summary>
        /// Entries were updated in place, so only the rename flag is sent; the view reads new
        /// states from the objects it already holds.
        /// </summary>
        private void sendState(bool renamed)
        {
            FireModelPropertyChanged(this, CreateCommandEventArgs("Visibility", new Dictionary<string, object>
            {
                { "Renamed", renamed }
            }));
        }

        /// <summary>
        /// The ids are the DataPath values of the selection comms under the "Graphics" selection;
        /// empty paths are dropped. The result is empty when there is no document or selection.
        /// </summary>
        private HashSet<string> currentSelection()
        {
            var ids = new HashSet<string>();
            var root = m_document?.GetSelection("Graphics", true, Context);
            if (root == null)
                return ids;
            foreach (var selection in root.GetCommChildren<ISelectionComm>(true))
                if (!string.IsNullOrEmpty(selection.DataPath))
                    ids.Add(selection.DataPath);
            return ids;
        }

        /// <summary>
        /// Called repeatedly by the view. A rebuild returns early, so state and selection checks
        /// wait for the next poll.
        /// </summary>
        private void pollSelection()
        {
            var doc = currentDocument();
            // Document switched or its geometry changed: rebuild the outline.
            if (!ReferenceEquals(doc, m_document) ||
                doc != null && doc.GetGeometricRoot(Context)?.ChildGeometries != m_rootChildren)
            {
                sendOutline();
                return;
            }

            // The selection is checked against m_known before refreshState, because unknown ids
            // mean the current maps are out of date.
            var ids = currentSelection();

            // Unknown ids in the selection mean new geometry: rebuild once.
            foreach (var id in ids)
                if (!m_known.Contains(id) && !m_ignored.Contains(id))
                {
                    sendOutline();
                    // m_known has just been rebuilt; ids still not in it are not outline objects
                    // and are ignored from now on.
                    foreach (var unknown in ids)
                        if (!m_known.Contains(unknown))
                            m_ignored.Add(unknown);
                    return;
                }

            // State is refreshed on every poll that does not rebuild, even when the selection is
            // unchanged.
            if (refreshState(out var renamed))
                sendState(renamed);

            if (ids.SetEquals(m_lastSelection))
                return;
            m_lastSelection = ids;
            FireModelPropertyChanged(this, CreateCommandEventArgs("Selection", new Dictionary<string, object>
            {
                { "Selected", new HashSet<string>(ids) }
            }));
        }

        /// <summary>
        /// Keeps only ids that still resolve in the document, in their given order; with no
        /// document the result is empty.
        /// </summary>
        private List<string> existing(IEnumerable<string> ids)
        {
            var found = new List<string>();
            if (m_document == null)
                return found;
            foreach (var id in ids)
                if (m_document.FindObject<IGeometryComm>(id, Context) != null)
                    found.Add(id);
            return found;
        }

        /// <summary>
        /// A single id whose entry selects exactly one object uses the single-select call. Anything
        /// else, such as a row with three racks or several ids, goes through the deselect call
        /// followed by a multi-select.
        /// </summary>
        private void selectItems(List<string> ids)
        {
            var items = existing(ids);
            if (items.Count == 1 && m_entries.TryGetValue(items[0], out var entry) && entry.SelectIds.Count == 1)
            {
                Context.CurrentApplication.AppSpec.SelectObject(items[0], Context);
            }
            else
            {
                Context.CurrentApplication.AppSpec.DeselectObject("a", Context);
                if (items.Count > 0)
                    Context.CurrentApplication.AppSpec.SelectObjects(items, true);
            }
            // Recording the resulting selection stops the next poll from echoing it back to the
            // view as a change.
            m_lastSelection = currentSelection();
        }

        /// <summary>
        /// An id that no longer resolves means the tree is stale, so the outline is rebuilt instead
        /// of opening an editor.
        /// </summary>
        private void openEditor(string id, CommandEventArgs args)
        {
            var geom = m_document?.FindObject<IGeometryComm>(id, Context);
            if (geom == null)
            {
                sendOutline();
                return;
            }
            // Groups open in the group editor; everything else in its own editor.
            if (geom is GeometryGroup)
                new EditGroupCommand
                {
                    Name = "Edit Group",
                    ForObjectType = geom.FullType,
                    DataPath = geom.GUID,
                    TargetPaths = geom.GUID
                }.Run(null, args);
            else
                ((GraphicsComm)Context.CurrentApplication["GraphicsEngine"]).OpenEditor(m_document, geom, Context);
        }

        /// <summary>
        /// Applies one visibility state to the listed entries and then reports the outcome, either
        /// with a full outline or with a state update.
        /// </summary>
        private void setVisibility(List<string> ids, OutlineVisibility state, CommandEventArgs args)
        {
            if (m_document == null)
                return;

            // The selection is captured before any command runs, so it can be restored afterwards.
            var selected = currentSelection();
            var parts = new HashSet<string>();
            // A group id expands to its members' ids, which are the listed objects such as rows or
            // root ducts, not the group itself.
            foreach (var id in ids)
                if (m_entries.TryGetValue(id, out var entry) && entry.IsGroup)
                    foreach (var member in entry.Members)
                        parts.Add(member.Id);
                else
                    parts.Add(id);

            // Here renamed marks an id that no longer resolves in the document; it leads to a full
            // rebuild instead of a state update.
            var renamed = false;
            foreach (var id in parts)
            {
                var geom = m_document.FindObject<IGeometryComm>(id, Context);
                if (geom == null)
                {
                    renamed = true;
                    continue;
                }
                switch (state)
                {
                    case OutlineVisibility.Ghosted:
                        // Each state runs its own command with the object as target and its id as
                        // DataPath, once for each resolved id.
                        new NearelyHideSelectedObjects
                        {
                            ForObjectType = geom.Type,
                            DataPath = id
                        }.Run(geom, args);
                        break;
                    case OutlineVisibility.Hidden:
                        new HideSelectedObjectCommand
                        {
                            ForObjectType = geom.Type,
                            DataPath = id
                        }.Run(geom, args);
                        break;
                    default:
                        new ShowIndividualObjectCommand
                        {
                            ForObjectType = geom.Type,
                            DataPath = id
                        }.Run(geom, args);
                        break;
                }
            }

            // Showing or ghosting may change the viewport selection: restore what remains.
            if (state != OutlineVisibility.Hidden && !currentSelection().SetEquals(selected))
            {
                // Only ids from the earlier selection that still exist are reselected.
                Context.CurrentApplication.AppSpec.DeselectObject("a", Context);
                var remaining = existing(selected);
                if (remaining.Count > 0)
                    Context.CurrentApplication.AppSpec.SelectObjects(remaining, true);
            }
            // Recorded so the next poll does not report this selection as a change.
            m_lastSelection = currentSelection();

            if (renamed)
                sendOutline();
            else
            {
                // The out value of refreshState is its rename flag, and it is sent as Renamed.
                // This update is sent even when no state changed.
                refreshState(out var changed);
                sendState(changed);
            }
        }
    }
}
