/*
 * Lets an editor view validate values only when it holds an AdvPostProcessingComm, and asks for a
 * full refresh when a view has changed. CanRun checks the rule action and the types; DoWork checks
 * the type again and then sets the RefreshAll temp value.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
    [CompiledScript("AdvPostProcessingEditorValidate")]
    public class AdvPostProcessingEditorValidate : CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            bool cannotRun = false;
            dynamic ruleAction = context.GetDataItem("RuleAction");

            if (!Equals(ruleAction, "ValidateValues"))
            {
                cannotRun = true;
            }

            dynamic target = context.GetObject("Target");
            if (!cannotRun && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))
            {
                cannotRun = true;
            }

            // Only the first element of the target's data decides the type check.
            dynamic ff = target.GetData(context)[0];

            if (!cannotRun && !CommFactory.IsOfType(ff.GetType(), "AdvPostProcessingComm"))
            {
                cannotRun = true;
            }

            return !cannotRun;
        }

        public override void DoWork(ICommContext context)
        {
            dynamic target = context.GetObject("Target");

            IGuiSetupAid aid = target.GetGuiAid();
            dynamic viewThatChanged = context.GetObject("ViewThatChanged");
            dynamic elem = aid.GetFrontCopy(context);

            // The type is checked again on the aid's front copy, not on the data that CanRun
            // looked at.
            if (!CommFactory.IsOfType(elem.GetType(), "AdvPostProcessingComm"))
            {
                return;
            }

            // RefreshAll is set only when a view reports a change; if ViewThatChanged is null,
            // nothing is set.
            if (viewThatChanged != null)
            {
                EditorAid.Temp(aid, "RefreshAll", context).Value = true;
            }
        }
    }
}
