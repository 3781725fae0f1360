/*
 * System that keeps a tree of named groups, addressed by dot-separated paths, that hold string
 * items and wrapped comm items. AddDataItem, AddCommItem and GetCommItem resolve their path
 * through GetChildPath, which adds missing groups as it walks. A GetCommItem lookup for an absent
 * item therefore leaves new empty groups behind. AddCommItem wraps an item in a container named by
 * its id, and GetCommItem returns that container's first child.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Extensions
{
    public class SearchIndexingSystem: SpecSystem, ISearchIndexingSystem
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

        /// <summary>
        /// Appends a simple named key/value pair to the tree.
        /// </summary>
        /// <param name="group">The group of items to place the key/value pair within.</param>
        /// <param name="name">The name of the key/value pair.</param>
        /// <param name="data">the value of the key/value pair.</param>
        /// <param name="context">The context to operate in.</param>
        /// <example>
        /// AddDataItem("GroupA.GroupB.GroupC.GroupD","Data Name","Data Value",context)
        /// </example>
        public virtual void AddDataItem(
            string group,
            string name,
            string data,
            ICommContext context)
        {
            GetChildPath(group, true, context).Add(
                new StringComm() { Name = name, Value = data });
        }

        public virtual void AddCommItem(
            string group, 
            string id,
            ICommBase data,
            ICommContext context)
        {
            IContainerComm cSubGroup = GetChildPath(group, true, context);
            // Each call adds a new wrapper; with one wrapper per id, GetCommItem finds the item as
            // that wrapper's first child.
            SimpleContainerComm item = new SimpleContainerComm() { Name = id };
            cSubGroup.Add(item);
            item.Add(data);
        }

        public virtual ICommBase GetCommItem(string group, string name, ICommContext context)
        {
            // Returns null when the wrapper exists but is empty, for instance when the path was
            // only just created by this lookup.
            IContainerComm cSubSubGroup = GetChildPath(group + "." + name, true, context);
            if (cSubSubGroup.Count > 0)
            {
                return cSubSubGroup[0];
            }
            else
            {
                return null;
            }
        }

        public virtual string GetDataItems(string path, ICommContext context)
        {
            string retVal = string.Empty;
            IContainerComm cSubSubGroup = GetChildPath(path, false, context);
            if (cSubSubGroup != null)
            {
                List<string> strings = new List<string>();
                // Only direct StringComm children count, and a repeated value is kept once at its
                // first position; example: values a, b, a are joined as a and b.
                foreach (StringComm sc in cSubSubGroup.GetCommChildren<StringComm>(false))
                {
                    if (!strings.Contains(sc.Value))
                    {
                        strings.Add(sc.Value);
                    }
                }
                retVal = Utils.StringUtilities.JoinByComma(strings);
            }
            return retVal;
        }

        public virtual IContainerComm GetChildPath(string group, bool createIfNotExist, ICommContext context)
        {
            // Example: A.B on an empty system adds A under this system and B under A, and returns
            // B.
            List<string> groupParts = StringUtilities.SplitByString(group, ".");
            IContainerComm retVal = this;
            foreach (string part in groupParts)
            {
                if (!retVal.Contains(part))
                {
                    SimpleContainerComm scc = new SimpleContainerComm();
                    scc.Name = part;
                    retVal.Add(scc);
                }
                else if (!(retVal[part] is IContainerComm))
                {
                    // If a part names an existing item that is not a container, the walk stops and
                    // returns the container holding that item, not null.
                    break;
                }
                retVal = (IContainerComm)retVal[part];
            }
            return retVal;
        }

        public virtual void AddSearchableItem(
            string sectionKey,
            IGuidComm guid,
            ICommContext context)
        {
        }



        public SearchIndexingSystem()
            : base()
        { }
    }
}
