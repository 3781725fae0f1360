/*
 * Updates the children of a preference group view after a refresh rule has run. CanRun lets DoWork
 * run only for the "PostRefreshValues" rule action with a non-null Target of type
 * PreferenceGroupViewSpec. DoWork handles only the "General::Units" and "Graphics::Snap" groups;
 * any other name does nothing.
 */
using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.CoolSim.Scripts
{
	[CompiledScript("PreferencesRefresh")]
	public class PreferencesRefresh : CompiledScriptEntry
	{


		public override bool CanRun( ICommContext context )
		{
			bool can_run = (RuleAid.Action(context.GetDataItem("RuleAction")) == "PostRefreshValues");

			ICommBase target = context.GetObject("Target");
			if (target == null)
			can_run = false;

			// Evaluated only when can_run is still true, so a null target never reaches GetType.
			if (can_run && !CommFactory.IsOfType(target.GetType(), "PreferenceGroupViewSpec"))
			    can_run = false;

			return can_run;
		}

		public override void DoWork( ICommContext context )
		{
			dynamic utilityTarget = context.GetObject("Target");
			var rd = context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
			if (utilityTarget.Name == "General::Units")
			{
				var unit_System = utilityTarget["Default Unit System"];
				// Sections are shown only for "Custom Units"; any other unit system hides them.
				bool is_custom = Equals(unit_System.ProxyStringValue, "Custom Units");
				foreach (var vs in utilityTarget.GetCommChildrenByType("IViewSpec", false))
				{
					if (vs is PreferenceSectionViewSpec)
					{
						vs.Visible = is_custom;
					}

					// Every child is reset and refreshed, whether or not its visibility changed.
					vs.Reset(context, true);
					vs.RefreshValues(context, true);
				}
			}
			else if (utilityTarget.Name == "Graphics::Snap")
			{
				//Get the snap on preferences.
				var use_auto_snap = utilityTarget["Use Automatic Snap"].GetDataValue(context);
				foreach (var vs in utilityTarget.GetCommChildrenByType("IViewSpec", false))
				{
					//If the thing isn't a preference setting then enable or disable it.
					var set_obj = ((!Equals(vs.Name, "Use Automatic Snap") && !(vs is PreferenceSectionViewSpec)) && !(vs is NoteViewSpec));
					// The snap toggle itself, sections and notes keep their enabled state; every
					// other child follows the toggle's value.
					if (set_obj)
					{
						vs.Enabled = use_auto_snap;
					}

					vs.Reset(context, true);
					vs.RefreshValues(context, true);
				}
			}
		}
	}
}
