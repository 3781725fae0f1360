/*
 * Decides whether the AdvPostProcessingEditorApply script may run: it requires an ApplyValues rule
 * action, an EditorViewSpec target, and a front copy from that target's GUI aid that is an
 * AdvPostProcessingComm.
 */
using System.Windows.Forms;

using Welvoro;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm.Graphics;
using Welvoro.CoolSim.Scripts;

namespace Welvoro.CoolSim.Scripts
{
    [CompiledScriptAttribute("AdvPostProcessingEditorApply")]
    public partial class AdvPostProcessingEditorApply:CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            dynamic obj = null;
            // res records a failed check, and the method returns its negation, so any failed check
            // makes CanRun return false.
            bool res = false;
            dynamic ruleActionObj = context.GetDataItem("RuleAction");
            if (!Equals(ruleActionObj, "ApplyValues"))
                res = true;
            obj = context.GetObject("Target");
            if ((!res && !CommFactory.IsOfType(obj.GetType(), "EditorViewSpec")))
                res = true;
            // The front copy is fetched only once the checks above have passed.
            if (res)
                return false;
            IGuiSetupAid guiAid = obj.GetGuiAid();
            obj = guiAid.GetFrontCopy(context);
            // The final type check looks at the front copy returned for this context, not at the
            // target itself.
            if ((!res && !CommFactory.IsOfType(obj.GetType(), "AdvPostProcessingComm")))
                res = true;
            return !res;
        }
    }
}
