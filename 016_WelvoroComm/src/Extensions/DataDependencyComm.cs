/*
 * Builds a tree of data dependencies. Each node persists polling, notification and status
 * settings, holds child dependencies, and passes their change notices upward. AttachDependency
 * stores a child under a name and subscribes HandleDataChange to the child's
 * OnDataDependencyChange. HandleDataChange pushes the sender onto the args' Handlers stack and
 * raises this node's own event. CreateDependencyAndAttach wraps a document in a new
 * DataDependencyItemComm through its Tag, and DetachDependency removes the children whose Tag is
 * that document. RefreshDependency calls Update on each direct child and stamps the verification
 * times; Update itself does nothing at this level.
 */
using System;
using System.Collections;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions
{
    public class DataDependencyComm<T> : DocumentComm, IDataDependencyComm<T> where T : IDocumentComm
    {
        protected int m_dependencyPollingFrequency;
        protected DateTime m_dependencyLastVerified;
        protected DateTime m_dependencyLastUpdated;
        protected DataDependencyStatus m_dependencyStatus;
        protected int m_dependencyNotificationFrequency;
        protected DataDependencyListeningType m_dependencyListeningType;
        protected bool m_isTightConnection = true;
        protected string m_dependencyListeningCustomPropertyCollection;
        protected string m_channelName;
        [System.ComponentModel.Category("Dependency"),
        System.ComponentModel.Description(""),
        StateProperty(FieldTypes.Integer)]
        public virtual int DependencyPollingFrequency { get { return m_dependencyPollingFrequency; } set { m_dependencyPollingFrequency = value; } }
        [System.ComponentModel.Category("Dependency"),
        System.ComponentModel.Description(""),
        StateProperty(FieldTypes.Date)]
        public virtual DateTime DependencyLastVerified { get { return m_dependencyLastVerified; } set { m_dependencyLastVerified = value; } }
        [System.ComponentModel.Category("Dependency"),
        System.ComponentModel.Description(""),
        StateProperty(FieldTypes.Date)]
        public virtual DateTime DependencyLastUpdated { get { return m_dependencyLastUpdated; } set { m_dependencyLastUpdated = value; } }
         [System.ComponentModel.Category("Dependency"),
        System.ComponentModel.Description(""),
        StateProperty(FieldTypes.String255)]
        public virtual DataDependencyStatus DependencyStatus { get { return m_dependencyStatus; } set { m_dependencyStatus = value; } }
         [System.ComponentModel.Category("Dependency"),
        System.ComponentModel.Description(""),
        StateProperty(FieldTypes.Integer)]
        public virtual int DependencyNotificationFrequency { get { return m_dependencyNotificationFrequency; } set { m_dependencyNotificationFrequency = value; } }
         [System.ComponentModel.Category("Dependency"),
        System.ComponentModel.Description(""),
        StateProperty(FieldTypes.String255)]
        public virtual DataDependencyListeningType DependencyListeningType { get { return m_dependencyListeningType; } set { m_dependencyListeningType = value; } }
         [System.ComponentModel.Category("Dependency"),
        System.ComponentModel.Description(""),
        StateProperty(FieldTypes.Boolean)]
        public virtual bool IsTightConnection { get { return m_isTightConnection; } set { m_isTightConnection = value; } }
         [System.ComponentModel.Category("Dependency"),
        System.ComponentModel.Description(""),
        StateProperty(FieldTypes.Text)]
        public virtual string DependencyListeningCustomPropertyCollection { get { return m_dependencyListeningCustomPropertyCollection; } set { m_dependencyListeningCustomPropertyCollection = value; } }
        [System.ComponentModel.Category("Dependency"),
        System.ComponentModel.Description(""),
        StateProperty(FieldTypes.String255)]
        public virtual string ChannelName { get { return m_channelName; } set { m_channelName = value; } }

        public event DataDependencyChangeNotify OnDataDependencyChange;
        /// <summary>
        /// When nothing listens to this node, the notice stops here and the sender is not pushed.
        /// So Handlers lists only the relays that were passed further up.
        /// </summary>
        public virtual void HandleDataChange(IDataDependencyComm sender, DataChangeDependencyArgs args)
        {
            if (OnDataDependencyChange != null)
            {
                // Pushes the child it heard from, then raises the event with this node as sender,
                // and the next level pushes it in turn.
                args.Handlers.Push(sender);
                OnDataDependencyChange.Invoke(this, args);
            }
        }

        public virtual void Update(ICommContext context)
        {

        }

        /// <summary>
        /// Keeps the dependency as a child under that name and passes its change notices on.
        /// </summary>
        public virtual void AttachDependency(string name, IDataDependencyComm deps, ICommContext context)
        {
            // Any child already under the name is removed first, so a name holds at most one
            // dependency.
            if (Contains(name))
                Remove(name);
            Add(name, deps);
            // From here on, changes raised by deps are passed on through this node's own event.
            deps.OnDataDependencyChange += HandleDataChange;
        }

        /// <summary>
        /// Makes a dependency item on the document (kept in its Tag) and attaches it under that
        /// name.
        /// </summary>
        public virtual void CreateDependencyAndAttach(string group, T doc, ICommContext context)
        {
            DataDependencyItemComm<T> item = new DataDependencyItemComm<T>();
            // DetachDependency later finds the item for this document through Tag.
            item.Tag = doc;
            // Creation counts as the last update; the verified time stays unset until a refresh.
            item.DependencyLastUpdated = DateTime.Now;
            AttachDependency(group, item, context);
        }

        public virtual void CreateDependencyAndAttachRaw(string group, IDocumentComm doc, ICommContext context)
        {
            // The cast throws InvalidCastException when doc is not null and is not a T.
            CreateDependencyAndAttach(group, (T)doc, context);
        }

        /// <summary>
        /// Removes the dependency items made on that document.
        /// </summary>
        public virtual void DetachDependency(IDocumentComm doc, ICommContext context)
        {
            // Searches only direct children. object.Equals compares Tag with doc through Tag's
            // Equals, so a document that is equal but not the same object also matches.
            foreach (IDataDependencyComm deps in GetCommChildren<IDataDependencyComm>(false))
            {
                if (object.Equals(deps.Tag, doc))
                {
                    // Unsubscribing first stops the removed item from passing further notices
                    // through this node.
                    deps.OnDataDependencyChange -= HandleDataChange;
                    Remove(deps);
                }
            }
        }

        /// <summary>
        /// Updates every dependency held and marks them verified now.
        /// </summary>
        public virtual void RefreshDependency<T0>(ICommContext context)
        {
            // Only direct children are updated, and through Update rather than RefreshDependency,
            // so deeper levels refresh only as far as their own Update does.
            foreach (IDataDependencyComm deps in GetCommChildren<IDataDependencyComm>(false))
            {
                deps.Update(context);
                deps.DependencyLastVerified = DateTime.Now;
            }
            // This node is stamped as verified even when it has no children.
            DependencyLastVerified = DateTime.Now;
        }

        /// <summary>
        /// Enumerates the children kept in the inherited m_dataList.
        /// </summary>
        public IEnumerator GetEnumerator()
        {
            return m_dataList.GetEnumerator();
        }
    }
}
