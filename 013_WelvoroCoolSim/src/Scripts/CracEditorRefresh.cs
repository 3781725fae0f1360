/*
 * Lets this script run only after values are refreshed on an editor view whose front copy is a
 * "Crac"; three checks run in order, and each later one is skipped once an earlier one fails.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.CoolSim.Scripts;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Scripts 
{
    [CompiledScriptAttribute("CracEditorRefresh")]
    public partial class CracEditorRefresh : CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            bool gdisable = false;

            // A missing RuleAction compares unequal, so it disables the script.
            if (!Equals(context.GetDataItem("RuleAction"), "PostRefreshValues"))
            {
                gdisable = true;
            }

            dynamic tgt = context.GetObject("Target");
            // The gdisable test comes first so that Target is not inspected when the action
            // already failed.
            if (!gdisable && !CommFactory.IsOfType(tgt.GetType(), "EditorViewSpec"))
            {
                gdisable = true;
            }

            if (!gdisable)
            {
                IGuiSetupAid aid = tgt.GetGuiAid();
                // The front copy comes from the target's GUI aid for this context.
                dynamic frontCopy = aid.GetFrontCopy(context);

                if (!CommFactory.IsOfType(frontCopy.GetType(), "Crac"))
                {
                    gdisable = true;
                }
            }

            // True only when all three checks passed.
            return !gdisable;
        }
    }
}
