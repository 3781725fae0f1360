/*
 * Decides whether the SupplementalCoolerEditor validation script may run for a context, from its
 * rule action and target type.
 */
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui;

namespace Welvoro.CoolSim.Scripts
{
    /// <summary>
    /// SupplementalCoolerEditor の値の妥当性確認を行うスクリプト。
    /// </summary>
    [CompiledScript("SupplementalCoolerEditorValidate")]
    public partial class SupplementalCoolerEditorValidate:CompiledScriptEntry
    {
        /// <summary>
        ///   "RuleAction" が "ValidateValues" で、"Target" が EditorViewSpec のときにスクリプトを実行可能と判断する
        /// </summary>
        /// <param name="context">スクリプトの実行コンテキスト</param>
        /// <returns>実行可能なら true</returns>
        public override bool CanRun(ICommContext context)
        {
            // This is a rejection flag, so it starts false and the method returns its negation.
            bool result = false;

            dynamic action = context.GetDataItem("RuleAction");
            if (!Equals(action, "ValidateValues"))
            {
                result = true;
            }

            dynamic target = context.GetObject("Target");
            // The type check runs only when the action matched, so GetType is never called on a
            // mismatched action's target.
            if (!result && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))
            {
                result = true;
            }
            // For example, "ValidateValues" with an EditorViewSpec target leaves the flag false
            // and returns true.
            return !result;
        }
    }
}
