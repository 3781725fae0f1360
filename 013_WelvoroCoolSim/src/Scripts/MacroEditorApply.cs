/*
 * Registered as the compiled script "MacroEditorApply", it switches an editor view's GUI aid from
 * its default refresh to refreshing from its front copy. CanRun accepts only an ApplyValues rule
 * action on an EditorViewSpec target whose data path resolves to a MacroComm.
 */
namespace Welvoro.CoolSim.Scripts
{
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Gui;
    using Welvoro.Comm.Gui.Interfaces;
    using Welvoro.Comm.Singletons;
    using Welvoro.Comm.Utils;

    [CompiledScriptAttribute("MacroEditorApply")]
    public class MacroEditorApply : CompiledScriptEntry
    {
        /// <summary>
        /// Each check only sets the flag, so this returns true only when all three hold; a
        /// MacroComm found for an "OtherAction" rule still returns false.
        /// </summary>
        public override bool CanRun(ICommContext context)
        {
            bool eitherDisables = false;
            dynamic ruleAction = context.GetDataItem("RuleAction");
            if (!Equals(ruleAction, "ApplyValues"))
            {
                eitherDisables = true;
            }
            dynamic @object = context.GetObject("Target");
            if (!eitherDisables && !CommFactory.IsOfType(@object.GetType(), "EditorViewSpec"))
            {
                eitherDisables = true;
            }
            // Only the first search result is tested, and this search runs even after an earlier
            // check has already failed.
            dynamic found = SearchManager.Instance.PathSearch(@object.DataPath, context)[0];
            if (!eitherDisables && !CommFactory.IsOfType(found.GetType(), "MacroComm"))
            {
                eitherDisables = true;
            }
            return !eitherDisables;
        }

        public override void DoWork(ICommContext context)
        {
            dynamic @object = context.GetObject("Target");
            IGuiSetupAid aid = @object.GetGuiAid();
            dynamic frontCopy = aid.GetFrontCopy(context);
            // The type is tested on the aid's front copy, not on the path search result; any other
            // type leaves the aid's refresh settings unchanged.
            if (CommFactory.IsOfType(frontCopy.GetType(), "MacroComm"))
            {
                aid.ScriptRequestsRefresh = false; // Disables default refresh
                aid.ScriptRequestsRefreshFromCopy = true; // Asks refreshes from copy
            }
        }
    }
}
