/*
 * Refreshes the units preferences group after a Reset rule action. CanRun checks the action and
 * the target's type, then DoWork rebuilds the default unit system choices and relabels quantity
 * fields for the application's units category.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.CoolSim.Scripts
{
	///<summary>Rebuils the preferences dialog with different unit systems.</summary>
	[CompiledScriptAttribute("PreferencesRebuild")]
	public class PreferencesRebuild : CompiledScriptEntry
	{
		public override bool CanRun(ICommContext context)
		{
			// The flag holds the inverse of the answer, and it starts false only for a Reset
			// action.
			bool ret = RuleAid.Action(context.GetDataItem("RuleAction")) != "Reset";
			ICommBase target = context.GetObject("Target");
			// Setting the flag for a null target also skips the type check below, so GetType is
			// never called on null.
			if (target==null)
				ret = true;
			if (!ret && !CommFactory.IsOfType(target.GetType(), "PreferenceGroupViewSpec"))
				ret = true;
			return !ret;
		}
		
		public override void DoWork(ICommContext context)
		{
			dynamic target = context.GetObject("Target");
			UnitsManager unitsMgr = UnitsManager.Instance;
			dynamic app = context.CurrentApplication;
			dynamic rootDocument = app.Session.CurrentContext.CurrentRootDocument;
			
			if (target.Name == "General::Units")
			{
				// Update defaults
				dynamic defaultChoice = target["Default Unit System"];
				// Two filtered systems A and B yield "A,B,Custom Units"; the custom entry always
				// ends the list.
				string options = "";
				foreach (CBPair<string, string> item in unitsMgr.GetFilteredSystems( app.UnitsCategory ))
					options += Py.Cat(item.Second) + ",";
				options += "Custom Units";
				defaultChoice.ChoiceLabels = options;
				
				// Add units label
				Dictionary<string, string>  dict = new Dictionary<string, string>(unitsMgr.GetQuantityDisplayNames(app.UnitsCategory));
				// Add units
				foreach (dynamic child in target.GetCommChildrenByType("IViewSpec", true))
				{
					string name = child.Name;
					// Children with no name or no matching quantity keep their current label.
					if (name!=null && dict.ContainsKey(name))
						child.Label = PreferenceText.QuantityLabel(dict[name]);
				}
			}
		}
	}
}
