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
            bool runProcessScript = false;
            List<string> scriptInfo = new List<string>();
            dynamic ruleAction = context.GetDataItem("RuleAction");
            scriptInfo.Add("# Action = " + ruleAction);

            if (ruleAction != "Activate")
            {
                runProcessScript = true;
                scriptInfo.Add("# --- NOT FOR ME - I ONLY WANT Activate ---");
            }            

            dynamic esdlInst = context.GetObject("Target");
            scriptInfo.Add("# " + Py.Str(esdlInst));

            if (!runProcessScript && !(esdlInst is CoolSimPackage) && (esdlInst.Name != "Send To RSF"))
            {
                runProcessScript = true;
                scriptInfo.Add("# --- NOT FOR ME - I ONLY WANT 'Send To RSF' ---");
            }

            if (runProcessScript)
            {
                Print(Py.Repr(scriptInfo));
            }

            return !runProcessScript;
        }


    }
}
