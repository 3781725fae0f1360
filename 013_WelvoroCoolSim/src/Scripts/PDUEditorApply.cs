/*
 * Lets the script run only when the rule action is "ApplyValues", the target is an EditorViewSpec
 * and the target's front copy is a PDU.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Graphics;

namespace Welvoro.CoolSim.Scripts
{
    [CompiledScript("PDUEditorApply")]
    public partial class PDUEditorApply : CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            // res flags rejection, and each later check is skipped once it is set.
            bool res = false;
            dynamic action = context.GetDataItem("RuleAction");
            if (!Equals(action, "ApplyValues")) res = true;
            dynamic target = context.GetObject("Target");
            if (!res && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))
                res = true;

            if (!res)
            {
                // Fetched only after the target passed the EditorViewSpec check.
                dynamic frontCopy = ((IGuiSetupAid)target.GetGuiAid()).GetFrontCopy(context);
                if (!CommFactory.IsOfType(frontCopy.GetType(), "PDU")) res = true;
            }

            return !res;
        }
    }
}
