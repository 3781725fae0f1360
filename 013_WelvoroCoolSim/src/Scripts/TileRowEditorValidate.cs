/*
 * Handles a value change in a tile row editor. CanRun accepts only a "ValidateValues" rule action
 * whose target is an EditorViewSpec; DoWork then acts on the front copy according to which view
 * changed. Rotating or swapping alignment changes the copy and sets the DoRepair flag, while
 * enabling auto alignment sets that flag only when its value is truthy. Reversing row direction
 * changes the copy without setting it. Every path past the early returns requests RefreshAll.
 */
using Welvoro.Comm.Utils;
using Welvoro.Comm.Base;
using System.Windows.Forms;
using Welvoro.Comm;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.CoolSim.Scripts
{
	[CompiledScript("TileRowEditorValidate")]
	public class TileRowEditorValidate : CompiledScriptEntry
	{
		public override bool CanRun(ICommContext context)
		{
			bool err = false;
			dynamic ruleAction = context.GetDataItem("RuleAction");
			if (!Equals(ruleAction, "ValidateValues"))
			{
				err = true;
			}
			dynamic target = context.GetObject("Target");
			// Because of the short-circuit, the target's type is checked only when the rule action
			// matched.
			if (!err && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))
			{
				err = true;
			}
			return !err;
		}

		public override void DoWork(ICommContext context)
		{
			dynamic comm = context.GetObject("Target");
			IGuiSetupAid setupAid = comm.GetGuiAid();
			dynamic front = setupAid.GetFrontCopy(context);
			// A front copy that is not a TileRow returns with nothing set, not even RefreshAll.
			if (!CommFactory.IsOfType(front.GetType(), "TileRow"))
			{
				return;
			}
			dynamic viewThatChanged = context.GetObject("ViewThatChanged");
			if (viewThatChanged == null)
			{
				return;
			}

			dynamic viewName = viewThatChanged.Name;
			if (Equals(viewName, "Rotate TileRow"))
			{
				front.RotateTileRow(context);
				EditorAid.Temp(setupAid, "DoRepair", context).Value = true;
			}
			else if (Equals(viewName, "Enable Auto Alignment"))
			{
				if (Py.Truth(EditorAid.Data(setupAid, "Enable Auto Alignment", context).Value))
				{
					EditorAid.Temp(setupAid, "DoRepair", context).Value = true;
				}
			}
			else if (Equals(viewName, "Swap Alignment"))
			{
				front.SwapAlignment(context);
				EditorAid.Temp(setupAid, "DoRepair", context).Value = true;
			}
			else if (Equals(viewName, "Swap Row Direction"))
			{
				front.ReverseRowDirection(context);
			}
			else if (Equals(viewName, "Tile Number"))
			{
				// A pick only shows the picked tile: the fields still hold the last pick's values, so
				// nothing is applied (or marked) and the fields are refreshed from the copy.
				EditorAid.Temp(setupAid, "Tile Number", context).Value = Py.Str(context.GetDataItem("ValueOfViewThatChanged"));
				setupAid.ScriptRequestsRefreshFromCopy = true;
				setupAid.DiscontinueEventProcessing = true;
			}
			// Reached for every view name, including names that match no branch.
			EditorAid.Temp(setupAid, "RefreshAll", context).Value = true;
		}
	}
}
