/*
 * Passes the raw command event to view-spec script entries. run stores the sender and args before
 * handing off to the entry-rule run. processScript forwards them to HandleCommandEvent when the
 * script's entry is a ViewSpecScriptEntry, and sends any other entry through the entry-rule
 * handling.
 */
#region

using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Extensions;

#endregion

namespace Welvoro.Comm.Gui.Actions
{
    public class ActionRunEventRule : ActionRunEntryRule
    {
        /// <summary>
        /// Each run overwrites these, and processScript reads whatever pair was stored last.
        /// </summary>
        private CommandEventArgs m_cachedArgs;
        private ICommBase m_cachedSender;

        public ActionRunEventRule()
        {
            CommandKey = "RunEventRule";
            m_objectVariableName = "";
        }

        public override bool IsMatch(CommandEventArgs args)
        {
            return true;
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            // Stored before base.run so they are already set when processing goes ahead.
            m_cachedArgs = args;
            m_cachedSender = sender;
            base.run(sender, args);
        }

        protected override string processScript(ITemplateComm script, ICommContext context)
        {
            var error = "";
            // The view-spec branch returns an empty error string and does not use context.
            if (script.GetScriptEntry() is ViewSpecScriptEntry)
                ((ViewSpecScriptEntry) script.GetScriptEntry()).HandleCommandEvent(m_cachedSender, m_cachedArgs);
            else
                error = base.processScript(script, context);
            return error;
        }

        /// <summary>
        /// Left empty because the work happens in processScript.
        /// </summary>
        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
        }
    }
}
