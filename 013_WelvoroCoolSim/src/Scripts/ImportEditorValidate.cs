/*
 * Implements a compiled script entry that gates and then runs a validation step on an import
 * editor. CanRun accepts only the "ValidateValues" rule action on an EditorViewSpec target whose
 * GUI aid yields an ImportComm front copy. DoWork reads the same Target from the context and its
 * front copy, then, for a changed view, takes that view's name.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
    [CompiledScript("ImportEditorValidate")]
    public class ImportEditorValidate : CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            bool hasError = false;
            dynamic ruleAction = context.GetDataItem("RuleAction");
            if (!Equals(ruleAction, "ValidateValues")) // only the ValidateValues action is accepted
            {
                hasError = true;
            }
            dynamic target = context.GetObject("Target"); // action target taken from the context
            // The object cast makes the null test a plain reference check, and the && skips
            // GetType once an error is already set or the target is null.
            if (!hasError && ((object)target == null || !CommFactory.IsOfType(target.GetType(), "EditorViewSpec")))
            {
                hasError = true;
            }
            if (hasError)
            {
                return false;
            }
            // Reached only with a non-null EditorViewSpec target, since every failure above
            // returns false first.
            IGuiSetupAid targetAid = target.GetGuiAid();
            if (targetAid == null)
            {
                return false;
            }
            dynamic targetSetup = targetAid.GetFrontCopy(context);
            if (!CommFactory.IsOfType(targetSetup.GetType(), "ImportComm"))
            {
                hasError = true;
            }
            return !hasError;
        }

        /// <summary>
        /// Target and its aid are used without null checks, so this relies on CanRun having
        /// returned true beforehand.
        /// </summary>
        public override void DoWork(ICommContext context)
        {
            dynamic app = context.CurrentApplication;
            object mainApp = context.CurrentMainApplication;
            var docUI = app.Session.CurrentContext.CurrentRootDocument;

            dynamic target = context.GetObject("Target"); // action target taken from the context
            IGuiSetupAid targetAid = target.GetGuiAid();

            object mainView = context.GetObject("MainView");

            dynamic viewThatChanged = context.GetObject("ViewThatChanged");
            dynamic setupTarget = targetAid.GetFrontCopy(context); // copy of the options the user holds in the target setup

            // ViewThatChanged is optional, so its name is read only when it is present and the
            // setup is still an ImportComm.
            if (viewThatChanged != null && CommFactory.IsOfType(setupTarget.GetType(), "ImportComm"))
            {
                var viewName = viewThatChanged.Name;
            }
        }
    }
}
