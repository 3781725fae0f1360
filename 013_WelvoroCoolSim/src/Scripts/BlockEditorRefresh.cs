/*
 * Lets this compiled script run only when the rule action is "PostRefreshValues", the target's
 * type counts as EditorViewSpec, and the target's GUI aid gives a front copy that is an IBlock but
 * not a PDU. Each check is skipped once an earlier one fails.
 */
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
    [CompiledScript("BlockEditorRefresh")]
    public partial class BlockEditorRefresh : CompiledScriptEntry
    {
        public override bool CanRun(Welvoro.Comm.Context.ICommContext context)
        {
            //temporary to solve a problem that editor is invalidated unnecessarily after each mouse move
            bool cannotRun = false;

            // The static object.Equals returns false for a null data item, so a missing RuleAction
            // also blocks the run.
            if (!Equals(context.GetDataItem("RuleAction"), "PostRefreshValues"))
            {
                cannotRun = true;
            }


            dynamic onTarget = context.GetObject("Target");
            // The guard keeps GetType and the later GetGuiAid call from running once the action
            // check has failed.
            if (!cannotRun
                && !CommFactory.IsOfType(onTarget.GetType(), "EditorViewSpec"))
            {
                cannotRun = true;
            }


            if (!cannotRun)
            {
                IGuiSetupAid aid = onTarget.GetGuiAid();
                dynamic frontCopy = aid.GetFrontCopy(context);
                // A front copy that is a PDU is rejected even when it also counts as an IBlock.
                if (!CommFactory.IsOfType(frontCopy.GetType(), "IBlock")
                    || CommFactory.IsOfType(frontCopy.GetType(), "PDU"))
                {
                    cannotRun= true;
                }
            }

            return !cannotRun;
        }
    }
}
