/*
 * Keeps a CRAC failure analysis editor's controls and per-run data in step after its values are
 * refreshed. CanRun accepts only the "PostRefreshValues" rule action, a target of type
 * EditorViewSpec, and a front copy of type CracFailureAnalysisComm. DoWork turns the analysis off
 * and locks its checkbox while either temporary faulty-CRAC or CRAC-off count is nonzero. It then
 * clamps the trial count, copies each active CRAC's status, flow rate and supply temperature for
 * all four runs into temp values, and shows, enables and refreshes the run tabs from them.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
    [CompiledScript("CracFailureAnalysisEditorRefresh")]
    public class CracFailureAnalysisEditorRefresh : CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            bool cannot = false;

            dynamic ruleAction = context.GetDataItem("RuleAction");
            // The cannot flag means each later check runs only if the earlier ones passed, so the
            // target is not inspected for other rule actions.
            if (!Equals(ruleAction, "PostRefreshValues")) cannot = true;

            dynamic target = context.GetObject("Target");
            if ((!cannot) && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec")) cannot = true;

            if (!cannot)
            {
                IGuiSetupAid editorAid = target.GetGuiAid();
                dynamic editor = editorAid.GetFrontCopy(context);
                if (!CommFactory.IsOfType(editor.GetType(), "CracFailureAnalysisComm")) cannot = true;
            }

            return !cannot;
        }
        public override void DoWork(ICommContext context)
        {
            dynamic app = context.CurrentApplication;
            dynamic db = app.Session.CurrentContext.CurrentRootDocument;

            dynamic target = context.GetObject("Target");

            IGuiSetupAid editorAid = target.GetGuiAid();

            List<Crac> cracs = db.GetActiveChildrenUnderRoot<Crac>(context);

            dynamic editor = editorAid.GetFrontCopy(context);

            // DoWork repeats the type check from CanRun and exits without changes for any other
            // editor type.
            if (!CommFactory.IsOfType(editor.GetType(), "CracFailureAnalysisComm")) return;

            dynamic useCracFailureAnalysis = EditorAid.Data(editorAid, "UseCracFailureAnalysis", context);

            dynamic tempFaultyCracCount = EditorAid.Temp(editorAid, "tempFaultyCracCount", context);
            dynamic tempCracOffCount = EditorAid.Temp(editorAid, "tempCracOffCount", context);

            dynamic cVariationsQty = editorAid.GetContainerViewSpec("VariationsQty", context);
            dynamic vUseCracFailureAnalysis = editorAid.GetCachedViewSpec("UseCracFailureAnalysis", context);

            // The checkbox is usable only when both counts are zero, for example 0 and 0. With 1
            // and 0 it is disabled, and the option is cleared on both the editor and its data
            // item.
            if (tempFaultyCracCount.Value == 0 && tempCracOffCount.Value == 0)
            {
                vUseCracFailureAnalysis.Enabled = true;
            }
            else
            {
                vUseCracFailureAnalysis.Enabled = false;
                editor.UseCracFailureAnalysis = false;
                useCracFailureAnalysis.Value = false;
            }

            bool useAnalysis = Py.Truth(useCracFailureAnalysis.Value);
            cVariationsQty.Enabled = useAnalysis;

            int numberOfTrials = (int)(editor["NumberOfTrials"].Value);
            // Clamps to the range 1 to 4. For example, 0 becomes 1 and 7 becomes 4. Variations
            // then holds one less, so four trials store 3.
            numberOfTrials = Math.Min(Math.Max(numberOfTrials, 1), 4);
            EditorAid.Temp(editorAid, "Variations", context).Value = numberOfTrials - 1;

            editor.UpdateRunContainers(context);

            // All four runs are filled for every CRAC, whatever the trial count.
            for (int k=0; k<4; k++)
            {
                foreach (dynamic crac in cracs)
                {
                    string cracName = crac.Name;

                    // Keys are the CRAC name plus the run index. For example, CRAC "C1" in run 2
                    // gives "C12", "C1FR2" and "C1T2".
                    EditorAid.Temp(editorAid, cracName + Py.Str(k), context).Value = editor.GetCracStatus(crac.GUID, k, context).Value;

                    EditorAid.Temp(editorAid, cracName + "FR" + Py.Str(k), context).Value = editor.GetCracFlowRate(crac.GUID, k, context).Value;
                    EditorAid.Temp(editorAid, cracName + "T" + Py.Str(k), context).Value = editor.GetCracSupplyTemperature(crac.GUID, k, context).Value;
                }
            }

            dynamic general = editorAid.GetContainerViewSpec("General", context);
            general.Reset(context, true);
            general.RefreshValues(context, true);
            
            for (int k = 0; k < 4; k++)
            {
                // A run tab shows only when analysis is on and its index is below the trial count.
                // For example, with 2 trials only runs 0 and 1 appear.
                bool visible = useAnalysis && (k < numberOfTrials);

                dynamic runSpec = editorAid.GetContainerViewSpec(CracFailureAnalysisEditor.RunTab(k), context);

                // MinimalReset runs only when visibility actually changes.
                if (runSpec.Visible != visible)
                {
                    runSpec.Visible = visible;
                    runSpec.MinimalReset(context, true);
                }

                dynamic runTable = editorAid.GetContainerViewSpec(CracFailureAnalysisEditor.RunTable(k), context);
                runTable.DoRefresh(context);
                foreach (dynamic crac in cracs)
                {
                    string cracName = crac.Name;
                    // Run settings are enabled from the status temp value written in the first
                    // loop, so that loop must run first.
                    CracFailureAnalysisEditor.EnableRunSettings(editorAid, cracName, k, Py.Truth(EditorAid.Temp(editorAid, cracName + Py.Str(k), context).Value), context);
                }

                runSpec.Reset(context, true);
                runSpec.RefreshValues(context, true);
            }
        }
    }
}
