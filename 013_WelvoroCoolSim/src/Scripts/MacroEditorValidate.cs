/*
 * Validates edits made in an editor for a MacroComm object, as a compiled script registered under
 * "MacroEditorValidate". CanRun lets the script run only for the "ValidateValues" rule action, on
 * an EditorViewSpec target whose first DataPath search result is a MacroComm. DoWork then works on
 * the front copy from the target's GUI aid. It keeps the YesRadio and NoRadio choices exclusive,
 * and on a CultureName change applies the new culture and refreshes the culture and currency
 * views.
 */
using System;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui;

namespace Welvoro.CoolSim.Scripts
{
    [Welvoro.Comm.Utils.CompiledScriptAttribute("MacroEditorValidate")]
    public class MacroEditorValidate : CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            // ret means "skip"; each check only sets it, and the method returns its negation.
            bool ret = false;

            dynamic ruleAction = context.GetDataItem("RuleAction");

            if (!Equals(ruleAction, "ValidateValues"))
            {
                ret = true;
            }

            dynamic target = context.GetObject("Target");

            // Only valid in Editors
            if (!ret && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))
            {
                ret = true;
            }

            // Runs whether or not ret is already set, and takes only the first match of the
            // search.
            dynamic dataPath = SearchManager.Instance.PathSearch(target.DataPath, context)[0];

            if (!ret && !CommFactory.IsOfType(dataPath.GetType(), "MacroComm"))
            {
                ret = true;
            }

            return !ret;
        }

        public override void DoWork(ICommContext context)
        {
            dynamic target = context.GetObject("Target");
            IGuiSetupAid aid = target.GetGuiAid();
            dynamic changedView = context.GetObject("ViewThatChanged");

            dynamic macroComm = aid.GetFrontCopy(context);

            if (!CommFactory.IsOfType(macroComm.GetType(), "MacroComm"))
                return;

            // With no changed view, nothing is done.
            if (changedView != null)
            {
                if (Equals(changedView.Name, "YesRadio"))
                {
                    // Clearing the other radio keeps at most one of the pair set.
                    EditorAid.Temp(aid, "NoRadio", context).Value = false;
                }
                else if (Equals(changedView.Name, "NoRadio"))
                {
                    EditorAid.Temp(aid, "YesRadio", context).Value = false;
                }
                else if (Equals(changedView.Name, "CultureName"))
                {
                    // The changed view is refreshed before the CultureName value is read and
                    // passed to SetCulture.
                    changedView.RefreshValues(context, true);
                    macroComm.SetCulture(EditorAid.Data(aid, "CultureName", context).Value, context);
                    // These views are refreshed after SetCulture, so they show values for the new
                    // culture.
                    aid.GetCachedViewSpec("CultureId", context).RefreshValues(context, true);
                    aid.GetCachedViewSpec("Currency Symbol", context).RefreshValues(context, true);
                    aid.GetCachedViewSpec("Currency Decimal Separator", context).RefreshValues(context, true);
                    aid.GetCachedViewSpec("Currency Group Separator", context).RefreshValues(context, true);
                }

            }
        }
    }
}
