/*
 * Runs a script rule either by calling one named compiled function with arguments taken from the
 * command, or by falling back to the base rule's script processing. run reads the function name
 * and argument values from the command's Data into fields. processScript then uses those fields,
 * so run must fill them before processScript runs.
 */
#region

using System.Collections.Generic;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

#endregion

namespace Welvoro.Comm.Gui.Actions
{
    public class ActionRunEntryRule : ActionRunRule
    {
        /// <summary>
        /// Holds the argument values in the order their names appear in ArgNames; the one list is
        /// cleared and reused on each run.
        /// </summary>
        private readonly List<object> m_argsCopy;
        private string m_funcName;

        public ActionRunEntryRule()
        {
            CommandKey = "RunEntryRule";
            m_objectVariableName = "";
            m_argsCopy = new List<object>();
        }

        public override bool IsMatch(CommandEventArgs args)
        {
            // Accepts every command without looking at args.
            return true;
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            // Arguments are rebuilt on each run. m_funcName is cleared when Data has no
            // FunctionName.
            m_argsCopy.Clear();
            m_funcName = args.Data != null && args.Data.ContainsKey("FunctionName") ? (string) args.Data["FunctionName"] : null;
            // For example, ArgNames "x,y" adds Data["x"] and then Data["y"], so the function gets
            // them in that order.
            if (args.Data != null && args.Data.ContainsKey("ArgNames"))
                foreach (var arg in StringUtilities.SplitByComma((string) args.Data["ArgNames"]))
                    m_argsCopy.Add(args.Data[arg]);
            base.run(sender, args);
        }

        protected override string processScript(ITemplateComm script, ICommContext context)
        {
            var error = "";
            // A null or empty name sends the script through the base processing; the
            // compiled-function branch always returns an empty error string.
            if (!string.IsNullOrEmpty(m_funcName))
                script.ExecuteCompiledFunctionNonSpecific(m_funcName, m_argsCopy, context);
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
