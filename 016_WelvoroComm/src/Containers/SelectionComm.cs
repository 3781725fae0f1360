/*
 * Represents a node in a selection tree, which is a group or an entry. An entry points at an
 * object through DataPath, may stand in for another selection through AliasFor, and records a
 * history of selection states. Nodes accept only other selection nodes as children, which is how
 * RootDocumentComm builds groups holding entries holding nested entries.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Containers
{
    public class SelectionComm : DocumentComm, ISelectionComm
    {
        protected string m_dataPath;
        protected string m_aliasFor;
        protected SelectionState m_currentSelectionState;
        protected SelectionState m_lastSelectionState;
        protected bool m_propagateSelectedState;
        private List<CBPair<string, SelectionState>> m_priorSelections;

        [StateProperty(FieldTypes.Text)]
        [System.ComponentModel.Category("SelectionComm")]
        [System.ComponentModel.Description("")]
        public virtual string DataPath
        {
            get { return m_dataPath; }
            set { m_dataPath = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [System.ComponentModel.Category("SelectionComm")]
        [System.ComponentModel.Description("")]
        public virtual string AliasFor
        {
            get { return m_aliasFor; }
            set { m_aliasFor = value; }
        }

        [System.ComponentModel.Category("DocumentComm")]
        [System.ComponentModel.Description("If true, this object is selected.")]
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool PropagateSelectedState
        {
            get { return m_propagateSelectedState; }
            set { m_propagateSelectedState = value; }
        }

        [System.ComponentModel.Category("SelectionComm")]
        [System.ComponentModel.Description("")]
        [StateProperty(FieldTypes.String50)]
        public virtual SelectionState CurrentSelectionState
        {
            get { return m_currentSelectionState; }
            set
            {
                // Every assignment, even of the same value, appends the outgoing state with the
                // local short time text and makes it LastSelectionState, so the history grows by
                // one each time.
                m_priorSelections.Add(new CBPair<string, SelectionState>(DateTime.Now.ToShortTimeString(), m_currentSelectionState));
                m_lastSelectionState = m_currentSelectionState;
                m_currentSelectionState = value;
            }
        }

        [System.ComponentModel.Category("SelectionComm")]
        [System.ComponentModel.Description("")]
        [StateProperty(FieldTypes.String50)]
        public virtual SelectionState LastSelectionState
        {
            // Read-only; it changes only through the CurrentSelectionState setter.
            get { return m_lastSelectionState; }
        }

        public SelectionComm()
        {
            m_priorSelections = new List<CBPair<string, SelectionState>>();
            // Both states start as Unknown, so the first assignment records Unknown as the prior
            // state.
            m_currentSelectionState = SelectionState.Unknown;
            m_lastSelectionState = SelectionState.Unknown;
        }

        public virtual ISelectionComm GetOtherIfAlias(ICommContext context)
        {
            if (!string.IsNullOrEmpty(AliasFor))
            {
                //breaks if alias to alias, below is a fix for that...
                ISelectionComm retVal = Parent.FindObject<ISelectionComm>(this.AliasFor, context);
                // Follows a chain of aliases to the last one; an alias cycle or a
                // broken link returns null.
                HashSet<ISelectionComm> visited = new HashSet<ISelectionComm>();
                // Each lookup goes through Parent, so every target must be findable from there.
                // Example: A aliases B, B aliases C, C has none: B is marked visited and C is
                // returned; with A aliasing B and B aliasing A, the loop visits B, then A, and
                // stops on B.
                while (retVal != null && !string.IsNullOrEmpty(retVal.AliasFor))
                {
                    if (!visited.Add(retVal))
                    {
                        return null;
                    }
                    retVal = Parent.FindObject<ISelectionComm>(retVal.AliasFor, context);
                }
                return retVal;
            }
            else
            {
                // Without an alias the selection stands for itself.
                return this;
            }
        }

        public List<ISelectionComm> GetGroups(ICommContext context)
        {
            List<ISelectionComm> returnList = new List<ISelectionComm>();
            // Keeps the child selections, as GetCommChildren returns them, that hold at least one
            // entry.
            foreach (ISelectionComm comm in this.GetCommChildren<ISelectionComm>())
            {
                if (comm.Count > 0)
                {
                    returnList.Add(comm);
                }
            }
            return returnList;
        }

        public override bool CanAddObject(ICommBase itemComm)
        {
            // Rejects anything that is not an ISelectionComm.
            return itemComm is ISelectionComm;
        }
    }
}
