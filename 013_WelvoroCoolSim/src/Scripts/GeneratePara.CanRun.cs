using System;
using System.Collections.Generic;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GeneratePara : CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            bool notForMeFlag = false;
            List<string> strList = new List<string>();

            dynamic ruleAction = context.GetDataItem("RuleAction");
            strList.Add("# Action = " + ruleAction);
            // With a dynamic value this compares strings by content; a null action also declines.
            if (ruleAction != "Activate")
            {
                notForMeFlag = true; strList.Add("--- NOT FOR ME - I ONLY WANT Activate ---");
            }

            var target = context.GetObject("Target");
            strList.Add("# " + Py.Str(target));

            // The target's Name is read only when the action check passed, so a non-Activate
            // action never touches Name and yields a single decline reason. CoolSimPackage runs
            // the rule with itself as the target.
            if (!notForMeFlag && !(target is CoolSimPackage) && ((dynamic)target).Name != "Send To RSF")
            {
                notForMeFlag = true; strList.Add("--- NOT FOR ME - I ONLY WANT 'Send To RSF' ---");
            }

            // Reasons are printed only when declining.
            if (notForMeFlag)
            {
                Print(Py.Repr(strList));
            }

            // If can run then return true
            return !notForMeFlag;

        }
    }

}
