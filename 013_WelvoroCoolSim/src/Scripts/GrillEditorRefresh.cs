/*
 * Lets this compiled script run only after a value refresh on an editor view whose front copy is a
 * grill, with later checks skipped once an earlier one fails.
 */
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Base;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Scripts
{
	[CompiledScript("GrillEditorRefresh")]
	public partial class GrillEditorRefresh : CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            // Marks a failed check; the method returns its negation.
            bool result = false;
            dynamic ruleAction = context.GetDataItem("RuleAction");
            if (!(Equals(ruleAction, "PostRefreshValues")))
            {
                result = true;
            }
            dynamic targ = context.GetObject("Target");
            if (!result && !CommFactory.IsOfType(targ.GetType(), "EditorViewSpec"))
            {
                result = true;
            }
            if (!result)
            {
                // Only reached for an editor view spec target, whose GUI aid supplies the front
                // copy.
                dynamic frontCopy = ((IGuiSetupAid)targ.GetGuiAid()).GetFrontCopy(context);
                if (!CommFactory.IsOfType(frontCopy.GetType(), "Grill"))
                {
                    result = true;
                }
            }
            return !result;
        }

    }
}
