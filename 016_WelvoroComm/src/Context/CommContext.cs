/*
 * Holds a session's working state in one packet. Typed properties such as the current application,
 * document, node and reporter are named object slots in that packet. AddDataItem and AddObjectItem
 * store other named data or objects beside them. Every accessor reads or writes m_packet, so
 * replacing DataHandler swaps the whole state at once. Names come from two stores, object paths
 * and data keys, and the text from ToString is what Duplicate parses back into a new context.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;


namespace Welvoro.Comm.Context
{
    public class CommContext : ICommContext
    {
        #region protected methods
        /// <summary>
        /// Backing store for every property and item below; both constructors set it, and only the
        /// DataHandler setter replaces it.
        /// </summary>
        protected IPacket m_packet;
        #region public methods

        /// <summary>
        /// Each getter casts whatever object sits in the named slot, so an object of another type
        /// stored under that name, for example through AddObjectItem, makes the getter throw
        /// InvalidCastException.
        /// </summary>
        public IApplicationComm CurrentApplication { get { return (IApplicationComm)m_packet.GetObjectFromName("CurrentApplication"); } set { m_packet.SetObjectFromName("CurrentApplication", value); } }
        public IMainApplicationComm CurrentMainApplication { get { return (IMainApplicationComm)m_packet.GetObjectFromName("CurrentMainApplication"); } set { m_packet.SetObjectFromName("CurrentMainApplication", value); } }
        public IThreadApplicationComm CurrentThreadApplication { get { return (IThreadApplicationComm)m_packet.GetObjectFromName("CurrentThreadApplication"); } set { m_packet.SetObjectFromName("CurrentThreadApplication", value); } }
        public IPackageComm CurrentPackage { get { return (IPackageComm)m_packet.GetObjectFromName("CurrentPackage"); } set { m_packet.SetObjectFromName("CurrentPackage", value); } }
        public IDocumentComm CurrentDocument { get { return (IDocumentComm)m_packet.GetObjectFromName("CurrentDocument"); } set { m_packet.SetObjectFromName("CurrentDocument", value); } }
        public IRootDocumentComm CurrentRootDocument { get { return (IRootDocumentComm)m_packet.GetObjectFromName("CurrentRootDocument"); } set { m_packet.SetObjectFromName("CurrentRootDocument", value); } }
        public ISpecSystem CurrentSystem { get { return (ISpecSystem)m_packet.GetObjectFromName("CurrentSystem"); } set { m_packet.SetObjectFromName("CurrentSystem", value); } }

        public IAuthComm CurrentAuthentication { get { return (IAuthComm)m_packet.GetObjectFromName("CurrentAuthentication"); } set { m_packet.SetObjectFromName("CurrentAuthentication", value); } }
        public ICommBase CurrentNode { get { return m_packet.GetObjectFromName("CurrentNode") ; } set { m_packet.SetObjectFromName("CurrentNode", value) ; } }
        public ICommBase CurrentSelectedNode { get { return m_packet.GetObjectFromName("CurrentSelectedNode") ; } set { m_packet.SetObjectFromName("CurrentSelectedNode", value) ; } }
        /// <summary>
        /// The slot name here is "Reporter", not "CurrentReporter", so code that reads the reporter
        /// by name must use that string.
        /// </summary>
        public IReporter CurrentReporter { get { return (IReporter)m_packet.GetObjectFromName("Reporter") ; } set { m_packet.SetObjectFromName("Reporter", value) ; } }
        /// <summary>
        /// Assigning a new packet replaces all current objects and data in one step; later reads
        /// see only the new packet's contents.
        /// </summary>
        public IPacket DataHandler { get { return m_packet ; } set { m_packet = value; } }
        #endregion
        #endregion
        public CommContext()
        {
            m_packet = new Packet();
        }
        /// <summary>
        /// Builds the packet from serialized text such as the output of ToString; Duplicate relies
        /// on this constructor.
        /// </summary>
        public CommContext(string data)
        {
            m_packet = new Packet(data);
        }
        public void AddDataItem(string name, object data)
        {
            m_packet.SetDataFromName(name, data);
        }
        public void AddObjectItem(string name, ICommBase comm)
        {
            m_packet.SetObjectFromName(name, comm);
        }
        /// <summary>
        /// Object names come first, then data names, and a name held in both stores appears twice;
        /// GetIsObject depends on this order.
        /// </summary>
        public List<string> GetNames()
        {
            List<string> retValue = new List<string>();
            retValue.AddRange(m_packet.Paths.Keys);
            retValue.AddRange(m_packet.DataKeys);
            return retValue;
        }
        /// <summary>
        /// Yields one flag per entry of GetNames in the same order, so index i of both lists
        /// describes the same name.
        /// </summary>
        public List<bool> GetIsObject()
        {
            List<bool> retValue = new List<bool>();
            foreach (string name in GetNames()) {
                retValue.Add(IsObject(name));
            }
            return retValue;
        }
        public bool IsObject(string name)
        {
            return m_packet.IsObject(name);
        }
        public virtual void Refresh()
        {
            m_packet.Refresh();
        }
        public virtual void Rebuild()
        {
            m_packet.Rebuild();
        }
        public virtual void Detach()
        {
            m_packet.Detatch();
        }
        public virtual void Merge(ICommContext context)
        {

        }
        /// <summary>
        /// Checks only the data store; an object stored under the same name is not found here, see
        /// HasObject.
        /// </summary>
        public bool HasDataItem(string name)
        {
            return m_packet.DataKeys.Contains(name);
        }
        public object GetDataItem(string name)
        {
            object retValue = null;
            retValue = m_packet.GetData(name);
            return retValue;
        }
        public ICommBase GetObject(string name)
        {
            ICommBase retValue = null;
            retValue = m_packet.GetObjectFromName(name);
            return retValue;
        }
        public bool HasObject(string name)
        {
            return m_packet.Paths.ContainsKey(name);
        }
        public void RemoveObjectItem(string name)
        {
            m_packet.SetObjectFromName(name, null);
        }
        public void RemoveDataItem(string name)
        {
            m_packet.SetDataFromName(name, null);
        }
        public override string ToString()
        {
            return DataHandler.ToString();
        }
        protected IPacket getPacket()
        {
            return new Packet();
        }
        /// <summary>
        /// The copy is rebuilt from this context's serialized text into a fresh packet, so it
        /// shares no packet instance with this context and holds what the text form carries.
        /// </summary>
        public virtual ICommContext Duplicate()
        {
            return new CommContext(ToString());
        }

        public virtual string ToStringAddGUIDPaths()
        {
            return DataHandler.ToStringAddGUIDPaths();
        }
        public virtual string ToStringUseCacheKeys()
        {
            return DataHandler.ToStringUseCacheKeys();
        }
    }
}
