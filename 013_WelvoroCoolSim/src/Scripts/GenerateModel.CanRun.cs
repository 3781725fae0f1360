/*
 * Decides whether the script runs: it runs only for the Activate action, and only when the target
 * is a CoolSimPackage or is named 'Send To RSF'. When it refuses, it prints the action and target
 * lines it collected.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GenerateModel : CompiledScriptEntry
    {        

        public override bool CanRun(ICommContext context)
        {
            bool cannotRun = false;
            List<string> scriptInfo = new List<string>();
            dynamic ruleAction = context.GetDataItem("RuleAction");
            scriptInfo.Add("# Action = " + ruleAction);

            if (ruleAction != "Activate")
            {
                cannotRun = true;
                scriptInfo.Add("# --- NOT FOR ME - I ONLY WANT Activate ---");
            }            

            dynamic target = context.GetObject("Target");
            scriptInfo.Add("# " + Py.Str(target));

            // Short-circuit order: a CoolSimPackage target passes without its Name being read, and
            // an action already refused skips this check.
            if (!cannotRun && !(target is CoolSimPackage) && (target.Name != "Send To RSF"))
            {
                cannotRun = true;
                scriptInfo.Add("# --- NOT FOR ME - I ONLY WANT 'Send To RSF' ---");
            }

            if (cannotRun)
            {
                Print(Py.Repr(scriptInfo));
            }

            return !cannotRun;
        }


    }
}
