/*
 * Provides the abstract base for a root document that keeps its selection groups, an undo/redo
 * container and an alternate naming expression as named children. It marks its parent package
 * modified whenever containers beneath it gain or lose children. The constructor creates those
 * three children and then hooks its own AddChild and RemoveChild events. The two handlers spread
 * the same hooks down to each container added later and take them off again when it is removed.
 * Selection groups are SelectionComm trees inside Selections, and every method that builds or
 * reads them finds the group through GetSelection, which can follow aliases. Several tree and
 * lifecycle members are empty or return null or an empty container.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Containers
{
    public abstract class RootDocumentComm : DocumentComm, IRootDocumentComm
    {
        #region IRootDocumentComm Members
        /// <summary>
        /// Keyed access to the child added under "Selections"; every selection method below reads
        /// its groups through this property.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public virtual IContainerComm Selections
        {
            get { return (IContainerComm)this["Selections"]; }
            set { this["Selections"] = value; }
        }

        /// <summary>
        /// Same keyed access as Selections, under "UndoRedo".
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public virtual IContainerComm UndoRedo
        {
            get { return (IContainerComm)this["UndoRedo"]; }
            set { this["UndoRedo"] = value; }
        }

        /// <summary>
        /// The key contains spaces and must match the one the constructor adds exactly.
        /// </summary>
        public virtual StringComm AlternateNamingExpression
        {
            get { return (StringComm)this["Alternate Naming Expression"]; }
            set { this["Alternate Naming Expression"] = value; }
        }

        public RootDocumentComm()
        {
            // These three children are added before the handlers are subscribed, so
            // RootDocumentComm_AddChild does not run for them and the Selections and UndoRedo
            // containers get no hooks of their own; changes inside them do not reach
            // DocumentHasChanged through these handlers.
            Add("Alternate Naming Expression", new StringComm(""));
            Add("Selections", new SimpleContainerComm());
            Add("UndoRedo", new SimpleContainerComm());
            AddChild += new AddChildHandler(RootDocumentComm_AddChild);
            RemoveChild += new RemoveChildHandler(RootDocumentComm_RemoveChild);
        }

        /// <summary>
        /// Unhooks a removed container and every container nested in it, so later edits in the
        /// detached subtree no longer mark this document changed. The descendant list is taken
        /// before unhooking, and each -= with a new delegate works because delegates with the same
        /// target and method compare equal.
        /// </summary>
        private void RootDocumentComm_RemoveChild(ICommBase comm)
        {
            if (comm is IContainerComm)
            {
                List<IContainerComm> descendants = ((IContainerComm)comm).GetCommChildren<IContainerComm>(true);
                ((IContainerComm)comm).AddChild -= new AddChildHandler(RootDocumentComm_AddChild);
                ((IContainerComm)comm).RemoveChild -= new RemoveChildHandler(RootDocumentComm_RemoveChild);
                foreach (IContainerComm child in descendants)
                {
                    child.AddChild -= new AddChildHandler(RootDocumentComm_AddChild);
                    child.RemoveChild -= new RemoveChildHandler(RootDocumentComm_RemoveChild);
                }
            }
            // Runs for every removed child, whether it is a container or not.
            DocumentHasChanged(CurrentContext);
        }

        /// <summary>
        /// Hooks a newly added container and every container already nested in it, so an add or
        /// remove at any depth calls these handlers again and each newly attached container is
        /// hooked in turn. Example: adding a container that holds one sub-container subscribes
        /// both, and a later add inside the sub-container marks the document changed.
        /// </summary>
        private void RootDocumentComm_AddChild(ICommBase comm)
        {
            if (comm is IContainerComm)
            {
                ((IContainerComm)comm).AddChild += new AddChildHandler(RootDocumentComm_AddChild);
                ((IContainerComm)comm).RemoveChild += new RemoveChildHandler(RootDocumentComm_RemoveChild);
                foreach (IContainerComm child in ((IContainerComm)comm).GetCommChildren<IContainerComm>(true))
                {
                    child.AddChild += new AddChildHandler(RootDocumentComm_AddChild);
                    child.RemoveChild += new RemoveChildHandler(RootDocumentComm_RemoveChild);
                }
            }
            DocumentHasChanged(CurrentContext);
        }

        /// <summary>
        /// Returns the ISelectionComm objects that are direct children of this document, not the
        /// groups kept inside Selections.
        /// </summary>
        [LaunchableMethod("RootDocument")]
        public virtual List<ISelectionComm> GetSelections(ICommContext context)
        {
            return this.GetCommChildren<ISelectionComm>(false);
        }

        [LaunchableMethod("RootDocument")]
        public virtual bool GetIsSelected(IDocumentComm obj, string group, ICommContext context)
        {
            // True only when the group, after alias resolution, exists and holds an entry named by
            // obj.GUID; a missing or unresolvable group gives false.
            return GetSelection(group, true, context)?.Contains(obj.GUID) ?? false;

        }
        [LaunchableMethod("RootDocument")]
        public virtual ISelectionComm GetSelection(string name, bool extendToAlias, ICommContext context)
        {
            // Null results when Selections is null, has no entry under name, or holds something
            // that is not an ISelectionComm; with extendToAlias the alias chain is followed and
            // may itself give null.
            if (Selections != null && Selections.Contains(name) && (Selections[name] is ISelectionComm))
            {
                if (extendToAlias)
                {
                    return ((ISelectionComm)Selections[name]).GetOtherIfAlias(context);
                }
                return (ISelectionComm)Selections[name];
            }

            return null;
        }

        [LaunchableMethod("RootDocument")]
        public virtual void AddSelection(IDocumentComm selection, string group, bool clearAllFirst, ICommContext context)
        {
            // The lookup follows aliases, so entries go to the group that an alias points at.
            ISelectionComm sels = GetSelection(group, true, context);
            // A missing group is created under its name in Selections; an existing one is emptied
            // only when clearAllFirst is set.
            if (sels == null)
            {
                sels = new SelectionComm();
                sels.Name = group;
                Selections.Add(sels);
            }
            else if (clearAllFirst)
            {
                sels.ClearAll();
            }

            SelectionComm selComm = null;
            // After a clear the entry is always new; otherwise an existing entry for the GUID is
            // reused instead of adding a second one with the same name.
            if (clearAllFirst || !sels.Contains(selection.GUID))
            {
                selComm = new SelectionComm();
                // Entries are named by GUID, which is the name GetIsSelected and RemoveSelection
                // look up.
                selComm.Name = selection.GUID;
                selComm.DataPath = selection.GUID;
                selComm.Description = selection.ToString();
                sels.Add(selComm);
            }
            else
            {
                selComm = (SelectionComm)sels[selection.GUID];
            }

            if (selection.SelectChildrenOnSelect == false)
            {
                return;
            }

            // Each selectable child gets its own entry nested under the selected document's entry.
            // Example: selecting a document with two selectable children in group "Main" gives
            // Main, then one entry for the document, then two entries beneath it.
            foreach (IDocumentComm child in selection.GetSelectableChildren(context))
            {
                SelectionComm childComm = new SelectionComm();
                childComm.Name = child.GUID;
                childComm.DataPath = child.GUID;
                childComm.Description = child.ToString();
                selComm.Add(childComm);
            }
        }

        [LaunchableMethod("RootDocument")]
        public virtual void RemoveSelection(IDocumentComm selection, string group, ICommContext context)
        {
            ISelectionComm sels = GetSelection(group, true, context);
            // Only top-level entries of the group are checked, so a document present only as a
            // nested entry stays; an absent group or entry is ignored.
            if (sels != null && sels.Contains(selection.GUID))
            {
                sels.Remove(selection.GUID);
            }
        }

        public virtual void RemoveSurfacePlanes(string group, ICommContext context)
        {        
        }

        [LaunchableMethod("RootDocument")]
        public virtual void RemoveSelections(string group, ICommContext context)
        {
            // Empties the group but keeps it in Selections, so later lookups still find it.
            ISelectionComm sels = GetSelection(group, true, context);
            if (sels != null)
            {
                sels.ClearAll();
            }
        }

        /// <summary>
        /// Replaces the whole content of a group from a dictionary: documents under "_Singles_"
        /// become top-level entries named by GUID, and each other key becomes an entry with one
        /// nested entry per listed document. Example: {"_Singles_": [A], "K": [B, C]} yields
        /// entries A and K, with B and C under K.
        /// </summary>
        public virtual void SetSelections(string group, Dictionary<string, List<IDocumentComm>> sels, ICommContext context)
        {
            ISelectionComm top = GetSelection(group, true, context);
            if (top == null)
            {
                top = new SelectionComm();
                top.Name = group;
                Selections.Add(top);
            }
            else
            {
                top.ClearAll();
            }

            foreach(string key in sels.Keys)
            {
                if(key == "_Singles_")
                {
                    foreach (IDocumentComm d in sels[key])
                    {
                        SelectionComm childComm = new SelectionComm();
                        childComm.Name = d.GUID;
                        childComm.DataPath = d.GUID;
                        childComm.Description = d.ToString();
                        top.Add(childComm);
                    }
                    continue;
                }

                // If the key cannot be resolved, the key itself serves as the description.
                IGuidComm obj = SearchManager.Instance.GetGuidById(key, context);
                SelectionComm selcomm = new SelectionComm();
                selcomm.Name = key;
                selcomm.DataPath = key;
                selcomm.Description = obj != null ? obj.ToString() : key;
                top.Add(selcomm);
                foreach(IDocumentComm d in sels[key])
                {
                    SelectionComm childComm = new SelectionComm();
                    // Nested entries take the document's Name and Description, but DataPath still
                    // holds the GUID that GetSelections(string, ...) resolves.
                    childComm.Name = d.Name;
                    childComm.DataPath = d.GUID;
                    childComm.Description = d.Description;
                    selcomm.Add(childComm);
                }
            }
        }

        /// <summary>
        /// Inverse of SetSelections: entries with no children go under "_Singles_", and entries
        /// with children are keyed by the GUID in their data path.
        /// </summary>
        public virtual Dictionary<string, List<IDocumentComm>> GetSelections(string group, ICommContext context)
        {
            Dictionary<string, List<IDocumentComm>> result = new Dictionary<string, List<IDocumentComm>>();
            // The "_Singles_" key is present even when the group is missing or empty.
            result.Add("_Singles_", new List<IDocumentComm>());
            ISelectionComm sels = GetSelection(group, true, context);
            if (sels != null)
            {
                foreach (ISelectionComm node in sels.GetCommChildren<ISelectionComm>(false))
                {
                    // An entry without children counts as a single, so a key given an empty list
                    // in SetSelections comes back here under "_Singles_" rather than under its own
                    // key.
                    if (node.Count == 0)
                    {
                        IGuidComm d = SearchManager.Instance.GetGuidById(node.DataPath, context);
                        // An id that does not resolve adds null, since casting a null reference
                        // succeeds.
                        result["_Singles_"].Add((IDocumentComm)d);
                    }
                    else
                    {
                        // Two grouped entries with the same DataPath make the Dictionary.Add below
                        // throw an ArgumentException.
                        List<IDocumentComm> list = new List<IDocumentComm>();
                        foreach (ISelectionComm childNode in node.GetCommChildren<ISelectionComm>(false))
                        {
                            IGuidComm d = SearchManager.Instance.GetGuidById(childNode.DataPath, context);
                            list.Add((IDocumentComm)d);
                        }
                        // The key is the node's DataPath, which SetSelections used as the name.
                        result.Add(node.DataPath, list);
                    }
                }
            }

            return result;
        }

        [LaunchableMethod("RootDocument")]
        public virtual void Undo(ICommContext context)
        {
        }

        [LaunchableMethod("RootDocument")]
        public virtual void Redo(ICommContext context)
        {
        }

        [LaunchableMethod("RootDocument")]
        public virtual void DocumentHasChanged(ICommContext context)
        {
            // Only a parent that is an IPackageComm is flagged modified; with any other parent or
            // none, nothing happens.
            if (this.Parent is IPackageComm)
            {
                ((IPackageComm)this.Parent).IsModified = true;
            }
        }

        [LaunchableMethod("RootDocument")]
        public virtual IStateApplierContainer GetPolishedDataTree(ICommContext context)
        {
            // The polished data tree is the browsable tree unchanged.
            return GetBrowsableTree(context);
        }

        /// <summary>
        /// Returns null in this class, as GetPolishedSummary does, so callers must allow for no
        /// tree.
        /// </summary>
        [LaunchableMethod("RootDocument")]
        public virtual IStateApplierContainer GetPolishedTaskTree(ICommContext context)
        {
            return null;
        }

        [LaunchableMethod("RootDocument")]
        public virtual IStateApplierContainer GetPolishedSummary(ICommContext context)
        {
            return null;
        }

        [LaunchableMethod("RootDocument")]
        public virtual void RepairDocument(ICommContext context)
        {
        }

        [LaunchableMethod("RootDocument")]
        public virtual void InitializeDocument(ICommContext context)
        {
        }
        #endregion
        #region IRoot Members
        public virtual IStateApplierContainer GetTree(TreeGroupings groups, TreeInfoTypes infoType, bool polished, Dictionary<string, Object> data, ICommContext context)
        {
            // An empty container whatever the groupings, info type, polish flag or data.
            return new StateApplierContainer();
        }

        public virtual IGuiSpec GetNewBaseNode(Dictionary<string, Object> data, IStateApplierContainer props, ICommContext context)
        {
            return null;
        }

        public virtual IStateApplierContainer GetResourceInfo(Dictionary<string, Object> data, ICommContext context)
        {
            // Carries only this document's name and its FullType value with that property's
            // version.
            StateApplierContainer retVal = new StateApplierContainer();
            retVal.Name = this.Name;
            retVal.AddApplierProperty("FullType", this.FullType, this.GetPropertyVersion("FullType"));
            return retVal;
        }

        /// <summary>
        /// The public accessors route through the protected overridable getRootChildren and
        /// getActiveRootChildren, and the active list defaults to the full list.
        /// </summary>
        public virtual List<T> GetChildrenUnderRoot<T>(ICommContext context) where T : IDocumentComm
        {
            return this.getRootChildren<T>(context);
        }

        public virtual List<T> GetActiveChildrenUnderRoot<T>(ICommContext context) where T : IDocumentComm
        {
            return this.getActiveRootChildren<T>(context);
        }
        public virtual IDocumentComm GetRoot(ICommContext context)
        {
            return null;
        }
        protected virtual List<T> getActiveRootChildren<T>(ICommContext context) where T : IDocumentComm
        {
            return this.getRootChildren<T>(context);
        }
        protected virtual List<T> getRootChildren<T>(ICommContext context) where T : IDocumentComm
        {
            List<T> retVal = new List<T>();
            // Scans the children of the node GetRoot returns and keeps those of type T, in
            // enumeration order.
            foreach (IDocumentComm item in GetRoot(context).GetCommChildren<IDocumentComm>())
            {
                if (item is T)
                {
                    retVal.Add((T)item);
                }
            }
            return retVal;
        }

        public virtual List<T> GetRootItems<T>(IStateApplierTestRoot compare, ICommContext context) where T : IDocumentComm
        {
            List<T> retVal = new List<T>();
            // Filters the active root children with compare.IsMatch, keeping their order.
            foreach (T item in this.GetActiveChildrenUnderRoot<T>(context))
            {
                if (compare.IsMatch(item, context))
                {
                    retVal.Add(item);
                }
            }
            return retVal;
        }
        #endregion

        #region IEnumerable Members

        /// <summary>
        /// Enumerates the inherited m_dataList directly rather than a filtered child list.
        /// </summary>
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            // required for recursion with .Net style enumeration
            return this.m_dataList.GetEnumerator();
        }
        #endregion

        protected virtual CBPair<string, Type> getTypeInfo(string name)
        {
    	    // The default pair, so no type information is supplied for any name.
    	    return default(CBPair<string, Type>);
        }

        protected virtual string getNodeType(TreeInfoTypes infoType)
        {
            // The same node type name is returned for every infoType.
            return "Welvoro.Comm.Specs.SimpleGuiSpec";
        }

        [LaunchableMethod("RootDocument")]
        public virtual void RefreshPending(ICommContext context)
        {
        }

        [LaunchableMethod("RootDocument")]
        public virtual void PostOpen(ICommContext context)
        { 
        }
    }
}
