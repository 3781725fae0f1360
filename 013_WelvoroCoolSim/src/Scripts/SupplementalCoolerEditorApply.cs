/*
 * Gates a compiled script so it runs only when the context's rule action is "ApplyValues" and its
 * target is an EditorViewSpec.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Scripts
{
    using Welvoro.Comm.Utils;
    using System.Windows.Forms;
    using Welvoro.Comm;
    using Welvoro.Comm.Context;
    using Welvoro.CoolSim;

    [CompiledScript("SupplementalCoolerEditorApply")]
    public partial class SupplementalCoolerEditorApply : CompiledScriptEntry
    {
        public override bool CanRun(Welvoro.Comm.Context.ICommContext context)
        {
            bool cannotRun = false;
            dynamic rule = context.GetDataItem("RuleAction");
            // The static Equals means a null or non-string rule counts as no match instead of
            // throwing.
            if (!Equals(rule, "ApplyValues"))
                cannotRun = true;

            dynamic target = context.GetObject("Target");
            // The check short-circuits, so the target's type is inspected only after the rule has
            // matched.
            if (false == cannotRun && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))
                cannotRun = true;

            return !cannotRun;
        }
    }
}
