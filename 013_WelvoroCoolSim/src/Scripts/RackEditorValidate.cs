/*
 * Lets the RackEditorValidate script run only when the context's RuleAction is "ValidateValues"
 * and its Target is an EditorViewSpec.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts {
    [CompiledScript("RackEditorValidate")]
    public partial class RackEditorValidate : CompiledScriptEntry {
        public override bool CanRun(ICommContext context) {
            var shouldReturnFalse = false;
            dynamic action = context.GetDataItem("RuleAction");
            // A null action compares unequal, so it also blocks the run.
            if (!Equals(action, "ValidateValues")) {
                shouldReturnFalse = true;
            }

            dynamic target = context.GetObject("Target");
            // Short-circuiting skips the type check once the action has failed.
            if (!shouldReturnFalse && !(CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))) {
                shouldReturnFalse = true;
            }
            return !shouldReturnFalse;
        }
    }
}
