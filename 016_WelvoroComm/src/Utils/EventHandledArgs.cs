/*
 * Carries the state that EventChain hands to each handler: the handled flag that stops the chain,
 * the handler's position and the chain length, a close-out flag fixed at construction, and a stack
 * of parent objects that handlers can push and pop.
 */
using System;
using System.Collections.Generic;

namespace Welvoro.Comm.Utils
{
    public class EventHandledArgs : EventArgs, IEventChainArgs
    {
        protected bool m_handled;
        protected bool m_isUninstall;
        private Stack<object> m_parents;
        private int m_index;
        private int m_total;

        public Stack<object> Parents
        {
            get { return m_parents; }
        }
        public virtual bool IsUninstallNotification
        {
            get { return m_isUninstall; }
        }
        public bool Handled
        {
            get { return this.m_handled; }
            set { this.m_handled = value; }
        }
        public int Position
        {
            get { return this.m_index; }
            set { this.m_index = value; }
        }
        public int Count
        {
            get { return this.m_total; }
            set { this.m_total = value; }
        }

        public EventHandledArgs(bool isCloseOut)
        {
            m_parents = new Stack<object>();
            m_isUninstall = isCloseOut;
        }
        /// <summary>
        /// The parameterless form creates an ordinary notification rather than a close-out.
        /// </summary>
        public EventHandledArgs() : this(false) { }

        public void PushParent(object parent)
        {
            m_parents.Push(parent);
        }
        public object PopParent()
        {
            // Stack<T>.Pop throws InvalidOperationException when no parent has been pushed.
            return m_parents.Pop();
        }
    } // end class   
} // end namespace
