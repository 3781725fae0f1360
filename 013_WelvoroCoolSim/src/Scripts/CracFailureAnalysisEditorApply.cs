/*
 * When an editor view applies its values and its front copy is a CRAC failure analysis object,
 * this script copies the editor's temporary values into that copy. CanRun gates on the action
 * name, the target's type and the front copy's type. DoWork then writes the analysis flag and the
 * trial count. For each trial and each CRAC it sets status, flow rate and supply temperature, read
 * from temporary keys built from the CRAC name and trial index. It ends by optionally requesting a
 * refresh from the copy.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Scripts
{
    [CompiledScript("CracFailureAnalysisEditorApply")]
    public class CracFailureAnalysisEditorApply : CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            bool RuleFailed = false;


            dynamic RuleAction = context.GetDataItem("RuleAction");
            if (!Equals(RuleAction, "ApplyValues")) RuleFailed = true;
            dynamic Target = context.GetObject("Target");
            if (!RuleFailed && !CommFactory.IsOfType(Target.GetType(), "EditorViewSpec")) RuleFailed = true;
            // The type checks are skipped once a rule has failed, so GetGuiAid is only called on
            // an EditorViewSpec target.
            if (!RuleFailed)
            {
                IGuiSetupAid Aid = Target.GetGuiAid();
                dynamic FrontCopy = Aid.GetFrontCopy(context);
                if (!CommFactory.IsOfType(FrontCopy.GetType(), "CracFailureAnalysisComm")) RuleFailed = true;
            }

            return !RuleFailed;
        }

        public override void DoWork(ICommContext context)
        {
            dynamic currentApp = context.CurrentApplication;
            var root = context.CurrentMainApplication;
            dynamic Session = currentApp.Session.CurrentContext.CurrentRootDocument;

            dynamic Target = context.GetObject("Target");
            IGuiSetupAid d = Target.GetGuiAid();
            List<Crac> crac_list = Session.GetActiveChildrenUnderRoot<Crac>(context);
            dynamic  g = d.GetFrontCopy(context);
            // DoWork repeats the front-copy type check and makes no changes if it fails.
            if (!CommFactory.IsOfType(g.GetType(), "CracFailureAnalysisComm"))  return;
            dynamic UseCracFailureAnalysis = EditorAid.Data(d, "UseCracFailureAnalysis", context).Value;
            g.UseCracFailureAnalysis = UseCracFailureAnalysis;


            // Trial indices run from 0 to Variations, so Variations 2 gives 3 trials.
            int number_of_trials = (int)EditorAid.Temp(d, "Variations", context).Value + 1;

            if (Py.Truth(EditorAid.Temp(d, "TurnedOn", context).Value))
            {
                // Clearing the flag makes this adjustment happen once per switch-on. A single
                // trial is raised to two while the analysis is enabled.
                EditorAid.Temp(d, "TurnedOn", context).Value = false;
                if (Py.Truth(UseCracFailureAnalysis) && number_of_trials == 1) number_of_trials = 2;
            }

            g["NumberOfTrials"].Value = number_of_trials;
            for (int number=0; number<number_of_trials; number++)
            {
                foreach (dynamic crac in crac_list)
                {
                    // For a CRAC named "A" in trial 1, status is read from key "A1", flow rate
                    // from "AFR1" and supply temperature from "AT1".
                    string key = crac.Name + Py.Str(number);
                    dynamic value = EditorAid.Temp(d, key, context).Value;
                    g.SetCracStatus(crac.GUID, number, value, context);
                }
            }
            
            for (int number=0; number<number_of_trials; number++)
            {
                foreach (dynamic crac in crac_list)
                {
                    string key = crac.Name + "FR" + Py.Str(number);
                    dynamic value = EditorAid.Temp(d, key, context).Value;
                    g.SetCracFlowRate(crac.GUID, number, value, context);
                }
            }
            for (int number=0; number<number_of_trials; number++)
            {
                foreach (dynamic crac in crac_list)
                {
                    string key = crac.Name + "T" + Py.Str(number);
                    dynamic value = EditorAid.Temp(d, key, context).Value;
                    g.SetCracSupplyTemperature(crac.GUID, number, value, context);
                }
            }

            if (Py.Truth(EditorAid.Temp(d, "RefreshAll", context).Value))
            {
                // Requests a refresh from the copy instead of a plain refresh, then clears
                // RefreshAll so it is not repeated on the next apply.
                d.ScriptRequestsRefresh = false;
                d.ScriptRequestsRefreshFromCopy = true;
                EditorAid.Temp(d, "RefreshAll", context).Value = false;
            }
        }
    }
}
