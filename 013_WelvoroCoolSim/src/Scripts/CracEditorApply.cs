/*
 * Allows the Apply action only when the rule action is ApplyValues, the target is an
 * EditorViewSpec, and that target's GUI aid returns a front copy of type Crac.
 */
#pragma warning disable 1591
namespace Welvoro.CoolSim.Scripts
{
	using Welvoro.Comm.Utils;
	using Welvoro.Comm.Context;
	using Welvoro.Comm.Base;
	using Welvoro.Comm.Gui.Interfaces;
	/// <summary>
	/// This script is for the Apply action of the Crac Editor Visualization.
	/// </summary>
	[CompiledScript("CracEditorApply")]
	public partial class CracEditorApply
	: CompiledScriptEntry
	{

		public override bool CanRun(ICommContext context)
		{
			var cannotRun = false;
			dynamic ruleAction = context.GetDataItem("RuleAction");
			// A missing or null rule action also fails this comparison and blocks the run.
			if(!Equals(ruleAction, "ApplyValues"))
			{
				cannotRun = true;
			}

			dynamic target = context.GetObject("Target");
			// Each later check is skipped once an earlier one has failed.
			if(!cannotRun && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))
			{
				cannotRun = true;
			}

			if(!cannotRun)
			{
				// Reached only after both earlier checks pass, so this cast runs on EditorViewSpec
				// targets alone.
				dynamic cracObject = ((IGuiSetupAid)target.GetGuiAid()).GetFrontCopy(context);
				if(!CommFactory.IsOfType(cracObject.GetType(), "Crac"))
				{
					cannotRun = true;
				}
			}

			return !cannotRun;
		}
	}
}
