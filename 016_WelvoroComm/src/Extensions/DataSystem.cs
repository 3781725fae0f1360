/*
 * Stores program data in a tree of named containers below this system, keyed by dotted paths that
 * begin with a DataSystemTypes name. Text items live under <type>.DataStrings, wrapped documents
 * under <type>.DataObjects, and versioned document references under <type>.DataReferences.
 * Dependency groups sit at paths split from their group name, path mappings under AttentionMap,
 * and translations under Localization or LocalizedProperties. Most lookups go through
 * GetChildFromPath, whose create flag decides whether missing nodes are made. Overloads without a
 * type pass EventHookup for text items and Default for documents and references.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Utils;
using Welvoro.Comm.AtomLists;

namespace Welvoro.Comm.Extensions
{
    public class DataSystem : SpecSystem, IDataSystem
    {
        #region SpecSystem Members

        /// <summary>
        /// Start-up, close and command handling add nothing to SpecSystem and only pass through to
        /// the base; Play does nothing.
        /// </summary>
        public override void InitializeSystem(ICommContext context)
        {
            base.InitializeSystem(context);
        }

        public override void Play(ICommContext context)
        {
        }

        public override void CloseSystem(ICommContext context)
        {
            base.CloseSystem(context);
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            base.HandleCommandEvent(sender, args);
        }

        #endregion

        //-----
        public virtual void AddDataItem(string group, string name, string data, ICommContext context)
        {
            AddDataItem(group, name, data, DataSystemTypes.EventHookup, context);
        }

        //-----
        public virtual void AddDataItem(string group, string name, string data, DataSystemTypes type, ICommContext context)
        {
            // Example: group Sensors with type EventHookup gives the path
            // EventHookup.DataStrings.Sensors, created if missing, and the text is added there as
            // a StringComm named name.
            IContainerComm groupContainer = GetChildFromPath(
                type.ToString() + ".DataStrings." + group, true, context);

            StringComm comm = new StringComm();
            comm.Name = name;
            comm.Value = data;
            groupContainer.Add(comm);
        }

        //-----
        public virtual string GetDataItems(string path, ICommContext context)
        {
            return GetDataItems(path, DataSystemTypes.EventHookup, context);
        }

        //-----
        public virtual string GetDataItems(string path, DataSystemTypes type, ICommContext context)
        {
            // Reading passes false, so a missing group gives string.Empty instead of being
            // created.
            IContainerComm groupContainer = GetChildFromPath(
                type.ToString() + ".DataStrings." + path, false, context);

            if (groupContainer != null)
            {
                List<string> results = new List<string>();

                List<StringComm> data = groupContainer.GetCommChildren<StringComm>(false);
                foreach (StringComm item in data)
                {
                    // Equal values are kept once, in first-seen order: items holding a, b and a
                    // give the list a, b before JoinByComma.
                    if (!results.Contains(item.Value))
                    {
                        results.Add(item.Value);
                    }
                }

                return StringUtilities.JoinByComma(results);
            }

            return string.Empty;
        }

        //-----
        public virtual void RemoveDataItem(string group, string name, string value, ICommContext context)
        {
            // This overload always looks in EventHookup and treats name as a container below the
            // group. Only the first StringComm whose Value equals value is removed; later equal
            // ones remain.
            IContainerComm container = GetChildFromPath(
                DataSystemTypes.EventHookup.ToString() + ".DataStrings."
                + group + "." + name, false, context);

            if (container == null)
            {
                return;
            }

            List<StringComm> children = container.GetCommChildren<StringComm>(false);
            foreach (StringComm comm in children)
            {
                if (comm.Value == value)
                {
                    comm.RemoveFromParent();
                    return;
                }
            }
        }

        //-----
        public virtual void RemoveDataItem(string group, string name, DataSystemTypes type, ICommContext context)
        {
            // Here the whole container at group.name is removed, not just one value.
            IContainerComm container = GetChildFromPath(
                type.ToString() + ".DataStrings."
                + group + "." + name, false, context);

            if (container != null) container.RemoveFromParent();
        }

        //-----
        public virtual void RemoveDataGroup(string group, DataSystemTypes type, ICommContext context)
        {
            // Removes the group container with everything below it; a missing group is ignored.
            IContainerComm container = GetChildFromPath(
                type.ToString() + ".DataStrings."
                + group, false, context);

            if (container != null) container.RemoveFromParent();
        }


        //-----
        public virtual void AddCommItem(string group, string id, IDocumentComm data, ICommContext context)
        {
            AddCommItem(group, id, data, DataSystemTypes.Default, context);
        }

        //-----
        public virtual void AddCommItem(string group, string id, IDocumentComm data, DataSystemTypes type, ICommContext context)
        {
            // Each document gets its own SimpleContainerComm named id under the group, and the
            // document is added into it.
            IContainerComm groupContainer = GetChildFromPath(
                type.ToString() + ".DataObjects." + group, true, context);

            SimpleContainerComm container = new SimpleContainerComm();
            container.Name = id;
            groupContainer.Add(container);
            container.Add(data);
        }

        //-----
        public virtual IDocumentComm GetCommItem(string group, string name, ICommContext context)
        {
            return GetCommItem(group, name, DataSystemTypes.Default, context);
        }

        //-----
        public virtual IDocumentComm GetCommItem(string group, string name, DataSystemTypes type, ICommContext context)
        {
            // The lookup passes true, so asking for a missing item creates an empty container at
            // that path and returns null. With several entries the last one is returned, and the
            // as cast yields null when it is not an IDocumentComm.
            IContainerComm container = GetChildFromPath(
                type.ToString() + ".DataObjects." + group + "." + name, true, context);

            if (container.Count > 0)
            {
                return container[container.Count - 1] as IDocumentComm;
            }

            return null;
        }

        //-----
        public void RemoveCommItem(string group, string name, DataSystemTypes type, ICommContext context)
        {
            // A missing path is ignored; otherwise the container is removed with all its contents.
            IContainerComm container = GetChildFromPath(
                type.ToString() + ".DataObjects." + group + "." + name, false, context);

            if (container != null) container.RemoveFromParent();
        }

        //-----
        public void RemoveCommGroup(string group, DataSystemTypes type, ICommContext context)
        {
            IContainerComm container = GetChildFromPath(
                type.ToString() + ".DataObjects." + group, false, context);

            if (container != null) container.RemoveFromParent();
        }


        //-----
        public virtual void AddReferenceItem(string group, string id, IDocumentComm data, ICommContext context)
        {
            AddReferenceItem(group, id, data, DataSystemTypes.Default, context);
        }

        //-----
        public virtual void AddReferenceItem(string group, string id, IDocumentComm data, DataSystemTypes type, ICommContext context)
        {
            IContainerComm groupContainer = GetChildFromPath(type.ToString() + ".DataReferences." + group, true, context);

            // For an existing id, the new document is compared with the entry at index 0. It is
            // inserted at index 0 only when CompareWith over VersionComparison.All returns a
            // positive number; otherwise the call changes nothing. Example: a container holding x,
            // with data comparing greater, ends up holding data, x.
            if (groupContainer.Contains(id))
            {
                IContainerComm container = (IContainerComm)groupContainer[id];
                IDocumentComm test = (IDocumentComm)container[0];

                if (data.CompareWith(test, VersionComparison.All, null, context) > 0)
                {
                    container.Add(data, 0);
                }
            }
            else
            {
                // A new id gets its own container, with the document as its only entry.
                SimpleContainerComm container = new SimpleContainerComm();
                container.Name = id;
                groupContainer.Add(container);
                container.Add(data);
            }
        }

        //-----
        public virtual IDocumentComm GetReferenceItem(string group, string name, ICommContext context)
        {
            return GetReferenceItem(group, name, DataSystemTypes.Default, context);
        }

        //-----
        public virtual IDocumentComm GetReferenceItem(string group, string name, DataSystemTypes type, ICommContext context)
        {
            // Like GetCommItem, this creates the path when missing. It also checks the type before
            // returning the last entry, so a non-document there gives null.
            IContainerComm container = GetChildFromPath(
                type.ToString() + ".DataReferences." + group + "." + name, true, context);

            if (container.Count > 0 && container[container.Count - 1] is IDocumentComm)
            {
                return container[container.Count - 1] as IDocumentComm;
            }

            return null;
        }

        //-----
        public void RemoveReferenceItem(string group, string name, DataSystemTypes type, ICommContext context)
        {
            IContainerComm container = GetChildFromPath(
                type.ToString() + ".DataReferences." + group + "." + name, false, context);

            if (container != null) container.RemoveFromParent();
        }

        //-----
        public void RemoveReferenceGroup(string group, DataSystemTypes type, ICommContext context)
        {
            IContainerComm container = GetChildFromPath(
                type.ToString() + ".DataReferences." + group, false, context);

            if (container != null) container.RemoveFromParent();
        }

        //-----
        public virtual void AddSearchableItem(IDocumentComm doc, ICommContext context)
        {
        }
        #region IEnumerable<ICommBase> Members

        /// <summary>
        /// Enumerates m_dataList, a field declared in a base type.
        /// </summary>
        public System.Collections.IEnumerator GetEnumerator()
        {
            return this.m_dataList.GetEnumerator();
        }

        #endregion

        /// <summary>
        /// New nodes along a path are plain containers named after the node at position pos; for
        /// example, nodes a, b, c with pos 1 give a container named b.
        /// </summary>
        protected override IContainerComm getNewChildContainer(List<string> nodes, int pos, ICommContext context)
        {
            return new SimpleContainerComm(nodes[pos]);
        }

        //-----
        public virtual IDataDependencyContainer<T> GetDependencyGroup<T>(string group, ICommContext context)
            where T : IDocumentComm
        {
            // The last period-separated segment of group names the dependency group, and the rest
            // locates its parent. For a.b.c the name is c and the remaining list holds a and b,
            // which are rejoined by StringUtilities.JoinByComma and opened with create set.
            List<string> path = StringUtilities.SplitByString(group, ".");
            string name = path[path.Count - 1];
            path.RemoveAt(path.Count - 1);
            IContainerComm container = GetChildFromPath(StringUtilities.JoinByComma(path), true, context);
            IDataDependencyContainer<T> dependencyGroup = null;

            // An existing child of that name is reused and cast to IDataDependencyContainer<T>;
            // otherwise a new DataDependencyContainer<T> is made and added, so the group exists
            // after any call.
            if (!container.Contains(name))
            {
                dependencyGroup = new DataDependencyContainer<T>();
                dependencyGroup.Name = name;
                container.Add(dependencyGroup);
            }
            else
            {
                dependencyGroup = (IDataDependencyContainer<T>)container[name];
            }

            return dependencyGroup;
        }

        //-----
        public virtual IDataDependencyContainer GetDependencyGroupRaw(string group, ICommContext context)
        {
            // The untyped form uses IDocumentComm as T. RemoveDependency and both group refresh
            // calls go through it, so they too create the group when it is missing.
            return GetDependencyGroup<IDocumentComm>(group, context);
        }

        //-----
        public void AddDependency<T>(string group, string name, T doc, ICommContext context)
            where T : IDocumentComm
        {
            IDataDependencyContainer<T> dependencyGroup = GetDependencyGroup<T>(group, context);
            dependencyGroup.CreateDependencyAndAttach(name, doc, context);
        }

        //-----
        public void AddDependency(string group, string name, IDocumentComm doc, ICommContext context)
        {
            AddDependency<IDocumentComm>(group, name, doc, context);
        }

        //-----
        public void RemoveDependency(string group, string name, ICommContext context)
        {
            GetDependencyGroupRaw(group, context).DetachDependency(group, name, context);
        }

        //-----
        public void RefreshDependencies(string group, string name, ICommContext context)
        {
            GetDependencyGroupRaw(group, context).RefreshDependency(group, name, context);
        }

        //-----
        public void RefreshAllDependencies(string group, ICommContext context)
        {
            GetDependencyGroupRaw(group, context).RefreshAllDependencies(group, context);
        }

        //-----
        public List<IDataDependencyComm<T>> GetDependencies<T>(string group, string name, ICommContext context)
            where T : IDocumentComm
        {
            // The list holds at most one entry: the child named name when it is an
            // IDataDependencyComm<T>, and otherwise nothing.
            List<IDataDependencyComm<T>> results = new List<IDataDependencyComm<T>>();
            IDataDependencyContainer<T> dependencyGroup = GetDependencyGroup<T>(group, context);
            if (dependencyGroup.Contains(name) && dependencyGroup[name] is IDataDependencyComm<T>)
                results.Add((IDataDependencyComm<T>)dependencyGroup[name]);
            return results;
        }

        //-----
        public void RefreshAllDependencies(ICommContext context)
        {
            // Walks every dependency container that GetCommChildren returns for this system with
            // its flag set to true, and refreshes each one.
            foreach (IDataDependencyContainer dependencyGroup in GetCommChildren<IDataDependencyContainer>(true))
                dependencyGroup.RefreshAllDependencies(context);
        }

        //-----
        /// <summary>
        /// Keeps the path of the document that answers for the name in the group.
        /// </summary>
        public void AddAttentionMapIem(string group, string name, string path, ICommContext context)
        {
            // Each level (AttentionMap, group and name) is created on first use. A repeat call for
            // the same group and name overwrites the stored path rather than adding a second one.
            if (!Contains("AttentionMap")) this.Add(new SimpleContainerComm("AttentionMap"));
            IContainerComm map = (IContainerComm)this["AttentionMap"];
            if (!map.Contains(group)) map.Add(new SimpleContainerComm(group));
            IContainerComm groupMap = (IContainerComm)map[group];
            if (!groupMap.Contains(name)) groupMap.Add(name, new StringComm());
            ((StringComm)groupMap[name]).Value = path;
        }

        //-----
        public IDocumentComm GetAttentionMapIem(string group, string name, ICommContext context)
        {
            // Any missing level, or an empty stored path, gives null; otherwise the stored path is
            // resolved with FindObject.
            if (!Contains("AttentionMap")) return null;
            IContainerComm map = (IContainerComm)this["AttentionMap"];
            if (!map.Contains(group) || !((IContainerComm)map[group]).Contains(name)) return null;
            string path = ((StringComm)((IContainerComm)map[group])[name]).Value;
            return string.IsNullOrEmpty(path) ? null : FindObject<IDocumentComm>(path, context);
        }

        //-----
        public List<IDataDependencyComm> GetDependenciesRaw(string group, string name, ICommContext context)
        {
            // Copies the typed result into a list of the untyped interface, holding zero or one
            // entry like GetDependencies.
            return new List<IDataDependencyComm>(GetDependencies<IDocumentComm>(group, name, context));
        }

        //-----
        public void AddLocalizationItem(
            string rawitem, string path, string file, string method,
            int lineNo, string locale, string translatedItem, ICommContext context)
        {
            AddLocalizationItem(rawitem, false, path, file, method, lineNo, locale, translatedItem, context);
        }

        //-----
        public void AddLocalizationItem(
            string rawitem, bool isField, string path, string file, string method,
            int lineNo, string locale, string translatedItem, ICommContext context)
        {
            // Blank file and method names fall back to DefaultFile and DefaultMethod, the same
            // defaults GetLocalizationItem uses, so both walk the same nodes.
            if (string.IsNullOrEmpty(file)) file = "DefaultFile";
            if (string.IsNullOrEmpty(method)) method = "DefaultMethod";
            // Fields and other items use separate roots. Below the root the tree runs rawitem,
            // locale, path, file, method, and each missing level is created.
            string localizationKey = isField ? "LocalizedProperties" : "Localization";
            if (!Contains(localizationKey)) this.Add(new SimpleContainerComm(localizationKey));
            IContainerComm localizations = (IContainerComm)this[localizationKey];

            if (!localizations.Contains(rawitem))
                localizations.Add(new SimpleContainerComm(rawitem));
            IContainerComm raw = (IContainerComm)localizations[rawitem];

            if (!raw.Contains(locale))
                raw.Add(new SimpleContainerComm(locale));
            IContainerComm loc = (IContainerComm)raw[locale];

            // Path and file pass through StringUtilities.ReplacePeriods before being used as node
            // names, both here and in GetLocalizationItem, so the two name the nodes alike.
            if (!loc.Contains(StringUtilities.ReplacePeriods(path)))
                loc.Add(new SimpleContainerComm(StringUtilities.ReplacePeriods(path)));
            IContainerComm pat = (IContainerComm)loc[StringUtilities.ReplacePeriods(path)];

            if (!pat.Contains(StringUtilities.ReplacePeriods(file)))
                pat.Add(new SimpleContainerComm(StringUtilities.ReplacePeriods(file)));
            IContainerComm fil = (IContainerComm)pat[StringUtilities.ReplacePeriods(file)];

            if (!fil.Contains(method))
                fil.Add(new SimpleContainerComm(method));
            IContainerComm meth = (IContainerComm)fil[method];

            string lnum = string.Format("Line {0}", lineNo);
            meth.Add(lnum, new StringComm(translatedItem));
        }

        //-----
        public string GetLocalizationItem(string rawitem, string path, string file, string method, int lineNo, string locale, ICommContext context)
        {
            return GetLocalizationItem(rawitem, false, path, file, method, lineNo, locale, context);
        }

        //-----
        public string GetLocalizationItem(string rawitem, bool isField, string path, string file, string method, int lineNo, string locale, ICommContext context)
        {
            string localizationKey = isField ? "LocalizedProperties" : "Localization";

            if (string.IsNullOrEmpty(file)) file = "DefaultFile";
            if (string.IsNullOrEmpty(method)) method = "DefaultMethod";

            if (Contains(localizationKey))
            {
                IContainerComm localizations = (IContainerComm)this[localizationKey];

                if (localizations.Contains(rawitem))
                {
                    IContainerComm raw = (IContainerComm)localizations[rawitem];

                    // Each level falls back to its first child when the requested key is absent,
                    // so a rawitem stored only for fr still returns the fr text when de is asked
                    // for. This requires every level to hold at least one child.
                    IContainerComm loc = (IContainerComm)raw[0];
                    if (raw.Contains(locale))
                        loc = (IContainerComm)raw[locale];

                    IContainerComm pat = (IContainerComm)loc[0];
                    if (loc.Contains(StringUtilities.ReplacePeriods(path)))
                        pat = (IContainerComm)loc[StringUtilities.ReplacePeriods(path)];

                    IContainerComm fil = (IContainerComm)pat[0];
                    if (pat.Contains(StringUtilities.ReplacePeriods(file)))
                        fil = (IContainerComm)pat[StringUtilities.ReplacePeriods(file)];

                    IContainerComm meth = (IContainerComm)fil[0];
                    if (fil.Contains(method))
                        meth = (IContainerComm)fil[method];

                    // When no entry has the looked-up name, the first entry under the method is
                    // returned.
                    string lnum = string.Format("Tr {0}", Math.Min(0, lineNo));
                    if (meth.Contains(lnum))
                    {
                        return ((StringComm)meth[lnum]).Value;
                    }
                    else
                    {
                        return ((StringComm)meth[0]).Value;
                    }
                }
            }

            // With no localization root, or no entry for rawitem, the raw text itself is returned
            // unchanged.
            return rawitem;
        }
    }
}
