/*
 * Records one command invocation: the GUID of the live command, a duplicate of that command kept
 * as its child, and the path of the command's result. SetCommand must be called before Copy or
 * GetOriginal mean anything.
 */
using System.Collections.Generic;

using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Commands
{
    public class CommandDescriptorComm : DocumentComm, ICommandDescriptorComm
    {
        private string m_originalGuid;
        private ICommandBase m_original;
        private string m_resultsPath;

        #region Properties

        public virtual string OriginalGuid
        {
            get
            {
                return m_originalGuid;
            }

            set
            {
                this.m_originalGuid = value;
            }
        }

        /// <summary>
        /// Returns the duplicate made by SetCommand, not the live command. The live one is reached
        /// through GetOriginal.
        /// </summary>
        public virtual ICommandBase Copy
        {
            get
            {
                return m_original;
            }
        }

        public virtual string ResultsPath
        {
            get
            {
                return m_resultsPath;
            }

            set
            {
                this.m_resultsPath = value;
            }
        }

        #endregion

        #region Methods

        public virtual ICommandBase GetOriginal(ICommContext context)
        {
            // Looks the live command up again by its GUID, so the result is null if the command
            // can no longer be found in that context.
            return this.FindObject<ICommandBase>(m_originalGuid, context);
        }

        public virtual void SetCommand(ICommandBase command, ICommContext context)
        {
            // Children from any earlier command are cleared first, so the descriptor holds exactly
            // one duplicate.
            ClearAll();

            m_originalGuid = command.GUID;

            // The duplicate keeps the command's name.
            m_original = (ICommandBase)command.Duplicate(command.Name);
            this.Add(m_original);
        }



        #endregion


        #region IEnumerable< ICommBase< ICommBase>> Members

        public System.Collections.IEnumerator GetEnumerator()
        {
            return m_dataList.GetEnumerator();
        }

        #endregion
    }
}
