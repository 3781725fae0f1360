/*
 * Extends the dependency node with named sub-containers of the same document type, and with
 * refresh and detach by name. The overloads that take a group ignore it and forward to the
 * name-only versions. RefreshDependency(name) runs that child's own RefreshDependency, while
 * RefreshAllDependencies refreshes this container's direct children.
 */
using System.Collections;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions
{
    public class DataDependencyContainer<T> : DataDependencyComm<T>, IDataDependencyContainer<T> where T : IDocumentComm
    {
        public new IEnumerator GetEnumerator()
        {
            return m_dataList.GetEnumerator();
        }

        public void AddDependencyContainer(string group, ICommContext context)
        {
            Contains(group);
        }

        /// <summary>
        /// Adds a dependency container of this container's document type under that name, once.
        /// </summary>
        public virtual void AddDependencyContainer<T0>(string name, ICommContext context)
        {
            // A child already under the name is kept as it is, even if it is not a container.
            if (!Contains(name))
                Add(name, new DataDependencyContainer<T>());
        }

        public virtual void RefreshDependency(string group, string name, ICommContext context)
        {
            RefreshDependency(name, context);
        }

        public virtual void RefreshDependency(string name, ICommContext context)
        {
            // A missing name, or a child that is not an IDataDependencyComm, is ignored.
            if (Contains(name) && this[name] is IDataDependencyComm)
                ((IDataDependencyComm)this[name]).RefreshDependency<T>(context);
        }

        public virtual void RefreshAllDependencies(string group, ICommContext context)
        {
            RefreshAllDependencies(context);
        }

        public virtual void RefreshAllDependencies(ICommContext context)
        {
            RefreshDependency<T>(context);
        }

        public virtual void DetachDependency(string group, string name, ICommContext context)
        {
            DetachDependency(name, context);
        }

        public virtual void DetachDependency(string name, ICommContext context)
        {
            // Removes by name only; a missing name is ignored.
            if (Contains(name))
                Remove(name);
        }
    }
}
