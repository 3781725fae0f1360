#region USINGZ

using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;

#endregion

namespace Welvoro.Comm.Utils
{ 
    /// <summary>
    /// Provides the basic layout for a script entry, basically a wrapper for script text,
    /// but also provides all the things a script template comm should do.
    /// </summary>
    public class ScriptEntry
    {
        #region METHODZ

        /// <summary>
        /// Returns if this can run at this moment.
        /// </summary>
        public virtual bool CanRun(ICommContext context)
        {
            // The base entry can never run; derived entries override this.
            return false;
        }

        /// <summary>
        /// Does the work.
        /// </summary>
        public virtual void DoWork(ICommContext context)
        {
        }

        /// <summary>
        /// Adds this entry to the given comm.
        /// </summary>
        public virtual void SetAssociatedScript(ITemplateComm script, ICommContext context)
        {
            // Registers this entry with the comm before keeping a reference, so both sides point
            // at each other.
            script.SetScriptEntry(this);
            m_script = script;
        }

        /// <summary>
        /// Gets the entry.
        /// </summary>
        public virtual ITemplateComm GetAssociatedScript(ICommContext context)
        {
            return m_script;
        }

        #endregion

        #region DATAZ

        private ITemplateComm m_script;

        #endregion
    }
}
