/*
 * Lets the script run only when the context's rule action is "ValidateValues" and its target
 * object is of type EditorViewSpec.
 */
using Welvoro.Comm.Utils;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
namespace Welvoro.CoolSim.Scripts
{
    [CompiledScript("CracEditorValidate")]
    public partial class CracEditorValidate: CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            bool retval = false;

            dynamic ruleAction = context.GetDataItem("RuleAction");
            if(!Equals(ruleAction, "ValidateValues")) {
                retval = true;
            }

            dynamic target = context.GetObject("Target");
            // The type test applies only when the action check passed.
            if((!retval)&&(!CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))) {
                retval = true;
            }

            // retval marks a failed check, so it is inverted here.
            return !retval;
        }
    }
}
