/*
 * Lets a rule's action run only after a values refresh on an editor view, by reading the trigger's
 * action name and target object from the rule context.
 */
namespace Welvoro.CoolSim.Scripts {
    using Microsoft.VisualBasic;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Utils;
    using Welvoro.Comm.Graphics;
    
    [CompiledScript("SupplementalCoolerEditorRefresh")]
    public partial class SupplementalCoolerEditorRefresh : CompiledScriptEntry {
        
        /// <summary>
        ///_调用规则时要求脚本判断触发条件的方法。如果返回true, 那么就进一步调用规则对应的Action_
        /// </summary>
        /// <param name="context">_描述当前触发规则信息的上下文_</param>
        /// <returns>_返回真值表示当前符合条件, 会进一步调用规则对应的Action; 否则什么也不做_</returns>
        public override bool CanRun(ICommContext context) {
            // flag marks a rejection; the method returns its negation.
            bool flag = false;
            dynamic ruleAction = context.GetDataItem("RuleAction");
            if (!Equals(ruleAction, "PostRefreshValues")) {
                flag = true;
            }
            dynamic target = context.GetObject("Target");
            // Checked only when the action name matched, because the short-circuit skips it once
            // flag is set.
            if ((!flag && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))) {
                flag = true;
            }
            return !flag;
        }
    }
}
