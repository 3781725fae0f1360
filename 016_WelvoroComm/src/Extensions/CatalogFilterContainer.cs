/*
 * Walks a comma-separated path of keys down through nested containers, starting at this one. If
 * every key is found, it returns the names of the last container's direct children, or the path
 * itself when that container is empty.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Extensions
{
    using Base;

    public class CatalogFilterContainer : DocumentComm
    {
        [LaunchableMethod("Catalog Filter")]
        public virtual string GetFilterValues(string values, ICommContext context)
        {
            List<string> retVals = new List<string>();
            IContainerComm comm = this;
            bool notFound = false;
            foreach (string key in StringUtilities.SplitByComma(values))
            {
                // Each key must name a child of the current container. The cast on the next line
                // throws if that child is not an IContainerComm.
                if (comm.Contains(key))
                {
                    comm = (IContainerComm)comm[key];
                }
                else
                {
                    notFound = true;
                    break;
                }
            }

            if (notFound)
            {
                // retVals is still empty here, so a broken path gives whatever JoinByComma returns
                // for an empty list.
                return StringUtilities.JoinByComma(retVals);
            }

            if (comm.Count == 0)
            {
                // Example: values "a,b" that end on an empty container come back as "a,b"
                // unchanged.
                return values;
            }

            foreach (var child in comm.GetCommChildren<ICommBase>(false))
            {
                retVals.Add(child.Name);
            }
            
            return StringUtilities.JoinByComma(retVals);
        }
    }
}
