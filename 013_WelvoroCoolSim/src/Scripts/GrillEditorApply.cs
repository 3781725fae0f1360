using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
    [CompiledScript("GrillEditorApply")]
    public partial class GrillEditorApply : CompiledScriptEntry
    {
        /// <summary>
        /// Returns true only when all three checks pass; the first failing check sets cannotRun, so
        /// later checks are skipped and an early mismatch never touches Target or its gui aid.
        /// </summary>
        public override bool CanRun(ICommContext context)
        {

            bool cannotRun = false;
            dynamic frontCopy;
            dynamic target;

            dynamic ruleAction = context.GetDataItem("RuleAction");
            if (!Equals(ruleAction, "ApplyValues"))
            {             
                cannotRun = true;
            }

            target = context.GetObject("Target");
            // Target is fetched even when the action check failed, but its type is only inspected
            // if that check passed.
            if (!cannotRun && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))
            {
                cannotRun = true;
            }

            if (!cannotRun)
            {
                // Reached only for an EditorViewSpec target, so the cast to IGuiSetupAid applies
                // only to editor views.
                frontCopy = ((IGuiSetupAid)target.GetGuiAid()).GetFrontCopy(context);
                if (!CommFactory.IsOfType(frontCopy.GetType(), "Grill"))
                {
                    cannotRun = true;
                }
            }

            return !cannotRun;
        }
    }
}
