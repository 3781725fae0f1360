/*
 * Runs as a compiled script for rule action "ApplyValues" on an editor view whose front copy is an
 * energy-results object, writing the editor's "YesRadio" value into that copy's "Use Measured
 * Values" entry. CanRun checks the action, the target type and the front copy's type; DoWork
 * fetches the same front copy again before writing.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
#pragma warning disable 1591

    [CompiledScript("EnergyCalcEditorApply")]
    public class EnergyCalcEditorApply : CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            // Here result set to true means the script is rejected, and each later check is
            // skipped once it is set.
            bool result = false;
            dynamic action = context.GetDataItem("RuleAction");
            if (!Equals(action, "ApplyValues"))
            {
                result = true;
            }
            dynamic objContainer = context.GetObject("Target");
            if (!result && !CommFactory.IsOfType(objContainer.GetType(), "EditorViewSpec"))
            {
                result = true;
            }
            if (result)
            {
                return false;
            }
            // This runs only once the action and target are accepted, so the target is an
            // editor view that exposes GetGuiAid.
            IGuiSetupAid guideAid = objContainer.GetGuiAid();
            dynamic objFront = guideAid.GetFrontCopy(context);
            if (!result && !CommFactory.IsOfType(objFront.GetType(), "EnergyResultsComm"))
            {
                result = true;
            }
            return !result;
        }

        public override void DoWork(ICommContext context)
        {
            dynamic objContainer = context.GetObject("Target");
            IGuiSetupAid guideAid = objContainer.GetGuiAid();
            dynamic frontCopy = guideAid.GetFrontCopy(context);
            // Repeats the type check from CanRun, so on a mismatch nothing is written and the
            // refresh flags stay as they were.
            if (!CommFactory.IsOfType(frontCopy.GetType(), "EnergyResultsComm"))
            {
                return;
            }
            var value = EditorAid.Temp(guideAid, "YesRadio", context).Value;
            frontCopy["Use Measured Values"].Value = value;
            // Turns off the plain refresh request and sets the refresh-from-copy request instead.
            guideAid.ScriptRequestsRefresh = false;
            guideAid.ScriptRequestsRefreshFromCopy = true;
        }
    }
}
