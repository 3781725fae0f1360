/*
 * Debug panel for the scripts of the rules in an enclosing editor view. updateSpec finds the first
 * IEditorViewSpec among the parents, registers as its rule-run listener and sets DataPath to the
 * comma-joined GUIDs of its rules. refreshValues fills the control with one name and script pair
 * per rule, plus a "Results" entry that lists the editor's rule runs. applyValues writes edited
 * pairs back to the matching script templates, and an "EditorScriptRun" event aimed at this spec's
 * GUID triggers a refresh.
 */
using System;
using System.Collections.Generic;
using System.Text;

using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;

using Welvoro.Comm.Atoms;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	public class DebugScriptsPanelViewSpec : AtomViewSpec<List<CBPair<string, string>>>

	{
		public DebugScriptsPanelViewSpec()
			: base()
		{
			m_type = ControlTypes.DebugScriptsPanel;
		}

		public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
		{
			// Only events whose Listener entry equals this GUID refresh the panel; args.Data must
			// be non-null for this check.
			if (args.CommandName == "EditorScriptRun" && args.Data.ContainsKey("Listener") && ((string)args.Data["Listener"]) == this.GUID)
			{
				refreshValues(args.Context);
			}
			else
			{
				base.HandleCommandEvent(sender, args);
			}
		}

		/// <summary>
		/// Takes the rule's first ITemplateComm child, found without recursion, as its script and
		/// returns null when there is none.
		/// </summary>
		private ITemplateComm getScript(IRuleAction action)
		{
			// get firstchild
			ITemplateComm templateComm = null;
			List<ITemplateComm> children = action.GetCommChildren<ITemplateComm>(false);
			if (children.Count > 0)
			{
				templateComm = children[0];
			}
			return templateComm;
		}

		#region build/init/update
		#region build
		protected override void buildSpec(ICommContext context)
		{
			base.buildSpec(context);
		}
		#endregion

		#region init
		protected override void initializeSpec(ICommContext context)
		{
			base.initializeSpec(context);
		}
		#endregion

		#region update
		protected override void updateSpec(ICommContext context)
		{
			base.updateSpec(context);
			// Only the first editor parent is used; the break stops the search there.
			foreach (IContainerComm comm in GetParents())
			{
				if (comm is IEditorViewSpec)
				{
					(comm as IEditorViewSpec).AddRuleRunListener(this);

					List<string> initializeListeners = new List<string>();
					foreach (IRuleAction rule in (comm as IEditorViewSpec).GetRules(context))
					{
						initializeListeners.Add(rule.GUID);
					}
					// For rules with GUIDs g1 and g2, DataPath becomes "g1,g2".
					DataPath = StringUtilities.JoinByComma(initializeListeners);
					break;
				}
			}
		}
		#endregion
		#endregion

		#region refresh
		protected override void refreshValues(ICommContext context)
		{
			base.refreshValues(context);

			// Without a control that holds a list of string pairs there is nothing to show, so the
			// method stops after the base refresh.
			if (!(ControlProxy is IValue<List<CBPair<string, string>>>))
			{
				return;
			}

			List<ICommBase> datas = GetData(context);

			List<CBPair<string, string>> values = new List<CBPair<string, string>>();
			foreach (ICommBase data in datas)
			{
				if (data is IRuleAction)
				{
					// A rule without a script child is skipped, because getScript returns null.
					ITemplateComm script = getScript((IRuleAction)data);
					if (script != null)
					{
						values.Add(new CBPair<string, string>(data.Name, script.Value));
					}
				}
			}

			foreach (IContainerComm comm in GetParents())
			{
				if (comm is IEditorViewSpec)
				{
					List<CBTriplet<string, DateTime, string>> ruleRuns = (comm as IEditorViewSpec).GetRuleRuns(context);
					StringBuilder build = new StringBuilder();
					// Each run becomes a block: a line of equals signs, the First value, the
					// Second value formatted by ToLongTimeString, a dashed line, then the Third
					// value and a line break.
					foreach (CBTriplet<string, DateTime, string> pair in ruleRuns)
					{
						build.AppendLine("==================");
						build.AppendLine(pair.First);
						build.AppendLine(pair.Second.ToLongTimeString());
						build.AppendLine("--------");
						build.Append(pair.Third);
						build.AppendLine();
					}
					// All runs are added as one extra entry named "Results" after the script
					// entries.
					values.Add(new CBPair<string, string>("Results", build.ToString()));
					break;
				}
			}

			(ControlProxy as IValue<List<CBPair<string, string>>>).Value = values;
		}
		#endregion

		#region apply
		protected override void applyValues(ICommContext context)
		{
			base.applyValues(context);

			if (!(this.ControlProxy is IValue<List<CBPair<string, string>>>))
			{
				return;
			}

			List<ICommBase> datas = GetData(context);
			// Reads back the pairs the control currently holds, which the user may have edited.
			List<CBPair<string, string>> refreshed = (ControlProxy as IValue<List<CBPair<string, string>>>).Value;

			Dictionary<string, ITemplateComm> names = new Dictionary<string, ITemplateComm>();
			foreach (ICommBase data in datas)
			{
				if (data is IRulesContainerBase)
				{
					ITemplateComm templateComm = getScript((IRuleAction)data);
					// A later item with the same Name replaces the earlier entry in the map.
					names[data.Name] = templateComm;
				}
			}

			// Pairs are matched by name, and a pair whose name matches no collected data item is
			// ignored.
			foreach (CBPair<string, string> pair in refreshed)
			{
				if (names.ContainsKey(pair.First))
				{
					names[pair.First].Value = pair.Second;
				}
			}
		}
		#endregion


	}
}
