/*
 * Decides whether the script may run: RuleAction must equal ApplyValues, Target must be an
 * EditorViewSpec, and the target's front copy must not be a PDU.
 */
#region

using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Interfaces;
using Microsoft.CSharp.RuntimeBinder;

#endregion

namespace Welvoro.CoolSim.Scripts
{
    [CompiledScript("BlockEditorApply")]
    public partial class BlockEditorApply : CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            var cannotRun = false;
            // Any value other than the string ApplyValues sets cannotRun.
            dynamic rule = context.GetDataItem("RuleAction");
            if (!Equals(rule, "ApplyValues")) cannotRun = true;

            dynamic target = context.GetObject("Target");

            if (!cannotRun && !CommFactory.IsOfType(target.GetType(),
                "EditorViewSpec")) cannotRun = true;

            // This runs only for a target that passed the checks above.
            dynamic frontCopy = cannotRun ? null : ((IGuiSetupAid)target.GetGuiAid()).GetFrontCopy(context);

            // Checking cannotRun first keeps a null frontCopy, left by a failed earlier check,
            // from being dereferenced.
            if (!cannotRun && CommFactory.IsOfType(frontCopy.GetType(),
                "PDU")) cannotRun = true;

            return !cannotRun;
        }
    }
}
