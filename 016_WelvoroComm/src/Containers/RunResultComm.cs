/*
 * Holds the outcome of one run as persisted state: success, execution context and target
 * identifiers, an expression text, and links to a parent run and child runs. The links are kept as
 * object references but stored as text. ParentRunGuid and ChildRunGuids turn them into GUIDs on
 * read and resolve GUIDs back through PathComm.FindObject with CurrentContext on write. Those
 * setters therefore need the referenced runs to be findable at the moment they are assigned.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using System.ComponentModel;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Containers
{
    public class RunResultComm : GuidComm, IRunResultComm
    {
        protected bool m_resultSuccessfull;
        protected string m_execContGuid;
        protected string m_objectType;
        private IRunResultComm m_parentRun;
        private List<IRunResultComm> m_childRuns;
        private string m_expValue;

        [StateProperty(FieldTypes.String255)]
        [Category("RunResultComm"), Description("object for which was run on")]
        public virtual string ForObjectId
        {
            get { return m_objectType; }
            set { m_objectType = value; }
        }

        [StateProperty(FieldTypes.Boolean)]
        public virtual bool ResultSuccessfull
        {
            get { return m_resultSuccessfull; }
            set { m_resultSuccessfull = value; }
        }

        [StateProperty(FieldTypes.String255)]
        public virtual string ExecCont
        {
            get { return m_execContGuid; }
            set { m_execContGuid = value; }
        }

        [StateProperty(FieldTypes.String255)]
        public virtual string ParentRunGuid
        {
            get
            {
                // With no parent the text is empty rather than null.
                if (m_parentRun != null)
                {
                    return m_parentRun.GUID;
                }
                else
                {
                    return string.Empty;
                }
            }
            set
            {
                // The found object is cast to IRunResultComm, so an object of another type throws;
                // a null result clears the parent, after which the getter gives an empty string.
                m_parentRun = (IRunResultComm)PathComm.FindObject(value, this.CurrentContext);
            }
        }

        [StateProperty(FieldTypes.Text)]
        public virtual string ExpressionString
        {
            get { return m_expValue; }
            set { m_expValue = value; }
        }

        [StateProperty(FieldTypes.Text)]
        public virtual string ChildRunGuids
        {
            get
            {
                // Joins child GUIDs in list order with StringUtilities.JoinByComma, the format the
                // setter splits.
                List<string> guids = new List<string>();
                foreach (IRunResultComm child in m_childRuns)
                {
                    guids.Add(child.GUID);
                }
                return StringUtilities.JoinByComma(guids);
            }
            set
            {
                List<string> names = StringUtilities.SplitByComma(value);
                // Assigning the text replaces the whole list, and a GUID that cannot be resolved
                // is skipped.
                m_childRuns.Clear();
                foreach (string name in names)
                {
                    IRunResultComm child = (IRunResultComm)PathComm.FindObject(name, this.CurrentContext);
                    if (child != null)
                    {
                        m_childRuns.Add(child);
                    }
                }
            }
        }

        public IRunResultComm ParentRun
        {
            get { return m_parentRun; }
            set { m_parentRun = value; }
        }

        public List<IRunResultComm> ChildRuns
        {
            get { return m_childRuns; }
            set { m_childRuns = value; }
        }

        public RunResultComm()
        {
            // The list is created here so ChildRunGuids can be read and assigned on a new object.
            m_childRuns = new List<IRunResultComm>();
        }
    }
}
