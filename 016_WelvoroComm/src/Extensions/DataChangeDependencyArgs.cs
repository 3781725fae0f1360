/*
 * Carries one data-dependency change notice: the transaction id, the kind of change, and the
 * document concerned. Handlers is a stack that starts with the document. Each relaying dependency
 * is pushed onto it as the notice moves upward, so its top shows the latest relay. ToString writes
 * the three fields as name=value; pairs.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Extensions
{
    public class DataChangeDependencyArgs : EventArgs
    {
        protected int m_transactionId;
        protected DataDependencyChangeType m_changeType;
        protected IDocumentComm m_doc;
        protected bool m_handled;
        private Stack<IDocumentComm> m_stack;

        public int TransactionId { get { return m_transactionId; } }
        public DataDependencyChangeType DataDependencyChange { get { return m_changeType; } }
        public IDocumentComm Doc { get { return m_doc; } set { m_doc = value; } }
        public Stack<IDocumentComm> Handlers { get { return m_stack; } set { m_stack = value; } }
        public DataChangeDependencyArgs()
            : base()
        {
            // Both constructors create the stack, so Handlers is never null unless its setter is
            // given null.
            m_stack = new Stack<IDocumentComm>();
        }
        public DataChangeDependencyArgs(int transactionId, DataDependencyChangeType changeType, IDocumentComm doc)
            : this()
        {
            m_transactionId = transactionId;
            m_changeType = changeType;
            m_doc = doc;
            // The document is the bottom of the Handlers stack, below every relay pushed later.
            m_stack.Push(doc);
        }
        public override string ToString()
        {
            string retVal = string.Empty;
            var argsOut = new List<CBPair<string, Object>>();
            argsOut.Add(new CBPair<string, object>(@"TransactionId", TransactionId));
            argsOut.Add(new CBPair<string, object>(@"DataDependencyChange", DataDependencyChange));
            argsOut.Add(new CBPair<string,object>(@"Doc", Doc));
            foreach(var pair in argsOut)
            {
                // A null value prints as nothing. With Doc null, the text ends in "Doc=;" and
                // every pair ends with a semicolon.
                retVal += pair.First + "=" + (pair.Second == null ? string.Empty : StringUtilities.ConvertObjectToString(pair.Second)) + ";";
            }

            return retVal;
        }
    }
}
