using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
    [CompiledScript("AdvPostProcessingEditorRefresh")]
    public partial class AdvPostProcessingEditorRefresh : CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            // Here result means "a condition failed"; the method returns its inverse, so any
            // failed check blocks the run.
            var result = false;
            dynamic ruleAction = context.GetDataItem("RuleAction");
            if (!Equals(ruleAction, "PostRefreshValues"))
            {
                result = true;
            }

            dynamic target = context.GetObject("Target");
            if (!result && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))
            {
                result = true;
            }

            if (!result)
            {
                // This is reached only for the post-refresh action on an editor view, so the cast
                // and front-copy lookup run only in that case.
                dynamic targetAid = ((IGuiSetupAid)target.GetGuiAid()).GetFrontCopy(context);
                if (!CommFactory.IsOfType(targetAid.GetType(), "AdvPostProcessingComm"))
                {
                    result = true;
                }
            }

            // True only when all three checks passed.
            return !result;
        }
    }
}
