/*
 * Runs as a compiled script for an editor whose front copy is an EnergyResultsComm. CanRun allows
 * it only when the rule action is "ValidateValues", the target is an EditorViewSpec and the
 * target's GUI aid yields such a front copy. DoWork fetches the same objects again and acts on the
 * name of the changed view. The YesRadio and NoRadio buttons clear each other, and a CultureName
 * change applies the new culture and refreshes the currency views.
 */
using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
namespace Welvoro.CoolSim.Scripts {

    [CompiledScript("EnergyCalcEditorValidate")]
    public class EnergyCalcEditorValidate : CompiledScriptEntry
    {
        /// <summary>
        /// The checks run in order, and once hasError is set each later check is skipped, so any
        /// one of the three can make the result false.
        /// </summary>
        public override bool CanRun(ICommContext context)
        {
            bool hasError = false;
            dynamic errors;

            errors = context.GetDataItem("RuleAction");
            // A missing or null RuleAction item fails this comparison and sets hasError.
            if (!Equals(errors, "ValidateValues"))
            {
                hasError = true;
            }
            // Target is read even when the action check already failed, but is used only once
            // that check has passed.
            dynamic target = context.GetObject("Target");
            if (hasError == false && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))
            {
                hasError = true;
            }

            // The front copy is fetched only once the earlier checks have passed.
            if (hasError == false)
            {
                IGuiSetupAid guiAid = target.GetGuiAid();
                dynamic current = guiAid.GetFrontCopy(context);
                if (!CommFactory.IsOfType(current.GetType(), "EnergyResultsComm"))
                {
                    hasError = true;
                }
            }
            return !hasError;
        }

        /// <summary>
        /// The front-copy type check is repeated here, and DoWork returns without changes if it
        /// fails.
        /// </summary>
        public override void DoWork(ICommContext context)
        {

            dynamic target = context.GetObject("Target");
            IGuiSetupAid guiAid = target.GetGuiAid();
            dynamic viewThatChanges = context.GetObject("ViewThatChanged");
            dynamic current = guiAid.GetFrontCopy(context);
            if (!CommFactory.IsOfType(current.GetType(), "EnergyResultsComm"))
            {
                return;
            }

            // A null changed view, or a name not matched below, leaves every value unchanged.
            if (viewThatChanges!=null)
            {
                // Setting the opposite radio to false lets the pair act as a single yes-or-no
                // choice.
                if (Equals(viewThatChanges.Name, "YesRadio"))
                {
                    EditorAid.Temp(guiAid, "NoRadio", context).Value = false;
                    return;
                }
                else if (Equals(viewThatChanges.Name, "NoRadio"))
                {
                    EditorAid.Temp(guiAid, "YesRadio", context).Value = false;
                    return;
                }
                else if (Equals(viewThatChanges.Name, "CultureName"))
                {
                    viewThatChanges.RefreshValues(context, true);
                    current.SetCulture(EditorAid.Data(guiAid, "CultureName", context).Value, context);
                    // These three refreshes come after SetCulture, so they run once the front copy
                    // holds the new culture.
                    guiAid.GetCachedViewSpec("Currency Symbol", context).RefreshValues(context, true);
                    guiAid.GetCachedViewSpec("Currency Decimal Separator", context).RefreshValues(context, true);
                    guiAid.GetCachedViewSpec("Currency Group Separator", context).RefreshValues(context, true);
                }
            }
        }
    }
}
