/*
 * Stores data in a tree of named containers addressed by dot-separated paths such as "a.b.c".
 * GetChildPath does all the walking and adds a SimpleContainerComm for each missing segment. The
 * other methods use it to store strings or wrapped objects under a group, read them back, list
 * them, or drop one branch so it is queried again. Play does nothing here and does not call the
 * base.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Extensions
{
    // ////////////////////////////////////////////////////
    /// <summary>
    /// Container for queryable objects.  Set search path
    /// as a dot separated path
    /// </summary>
    // ////////////////////////////////////////////////////
    public class QueryDataSystem : SpecSystem, IQueryDataSystem
    {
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

        public virtual void AddDataItem(string group, string name, string data, ICommContext context)
        {
            IContainerComm cont = GetChildPath( group, true, context );
            cont.Add( new StringComm { Name = name, Value = data } );
        }

        public virtual void AddCommItem(string group, string id, ICommBase data, ICommContext context)
        {
            IContainerComm cont = GetChildPath( group, true, context );
            // The object is wrapped in a container named by the id, so GetCommItem on the same
            // group and id finds it as that container's first child.
            SimpleContainerComm s = new SimpleContainerComm {Name = id};
            cont.Add( s );
            s.Add( data );
        }

        public virtual ICommBase GetCommItem( string group, string name, ICommContext context )
        {
            var result = GetChildPath( group + "." + name, true, context );
            // Returns the first child of the group.name container, or null when that container is
            // empty.
            if ( result.Count > 0 )
                return result[0];

            return null;
        }

        public virtual string GetDataItems(string path, ICommContext context)
        {
            IContainerComm comm = GetChildPath(path, false, context);
            if (comm != null)
            {
                List<string> list = new List<string>();
                // Values are deduplicated keeping first-seen order: the values x, y, x give x and
                // y, joined by commas.
                foreach (StringComm str in comm.GetCommChildren<StringComm>(false))
                    if (!list.Contains(str.Value))
                        list.Add(str.Value);
                return list.JoinByComma();
            }
            return string.Empty;
        }

        public virtual IContainerComm GetChildPath(string group, bool createIfNotExist, ICommContext context)
        {
            List<string> groupList = group.SplitByString(".");
            var cont = this as IContainerComm;
            foreach (string groupName in groupList)
            {
                // A missing segment is created as an empty container. A segment naming something
                // that is not a container stops the walk, and the last container reached is
                // returned: for "a.b.c" where b is a string item, the result is a.
                if (!cont.Contains(groupName))
                    cont.Add(new SimpleContainerComm
                    {
                        Name = groupName
                    });
                else if (!(cont[groupName] is IContainerComm))
                    break;
                cont = (IContainerComm)cont[groupName];
            }
            return cont;
        }

        public virtual void AddSearchableItem(IGuidComm guid, ICommContext context)
        {
        }

        public virtual void AddQueryContainer(IQueryDataContainer queryCont, ICommContext context)
        {
            // Adding only when the container is not already parented here avoids adding the same
            // container twice.
            if (queryCont.Parent != this)
                Add(queryCont);
        }

        /// <summary>
        /// One item for each object held under the dot-separated key, labelled by its name and
        /// located by its GUID path.
        /// </summary>
        public virtual List<IObjectItemInfo> GetItems(string key, ICommContext context)
        {
            List<IObjectItemInfo> items = new List<IObjectItemInfo>();
            IContainerComm cont = GetChildPath(key, false, context);
            foreach (ICommBase comm in cont.GetCommChildren<ICommBase>(false))
            {
                ObjectItemInfo item = new ObjectItemInfo();
                item.ItemPath = new GuidPath(comm).GetPathFromLastGuid();
                item.ItemLabel = comm.Name;
                item.ItemDescription = comm.Description;
                // Every item is marked selectable and also carries the object's description.
                item.IsSelectable = true;
                items.Add(item);
            }
            return items;
        }

        /// <summary>
        /// Drops what is held under the dot-separated path, so that it is queried again.
        /// </summary>
        public virtual void InvalidateQuery(string path, ICommContext context)
        {
            List<string> groupList = path.SplitByString(".");
            string last = groupList[groupList.Count - 1];
            groupList.RemoveAt(groupList.Count - 1);
            // The parent is found by walking all but the last segment. For "a.b.c", the child c is
            // removed from a.b, and a single segment like "a" is removed from this system.
            IContainerComm cont = groupList.Count > 0 ? GetChildPath(string.Join(".", groupList.ToArray()), false, context) : this;
            if (cont.Contains(last))
                cont.Remove(last);
        }
    }
}
