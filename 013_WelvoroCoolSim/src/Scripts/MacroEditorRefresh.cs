/*
 * Registers a script that refreshes a macro editor's views after a values refresh. CanRun returns
 * true only when the "RuleAction" data item equals "PostRefreshValues", "Target" is of type
 * "EditorViewSpec", and its GUI aid's front copy is of type "IMacroComm". DoWork then resets,
 * refreshes and lays out the "General" and "Inputs" container views in turn.
 */
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;


namespace Welvoro.CoolSim.Scripts
{
	[CompiledScript("MacroEditorRefresh")]
	public class MacroEditorRefresh : CompiledScriptEntry
	{
		public override bool CanRun(ICommContext context)
		{
			bool haltFlag = false;
			
			dynamic RuleAction = context.GetDataItem("RuleAction");
			// A null or any other action value sets the halt flag.
			if ( !Equals(RuleAction, "PostRefreshValues") )
				haltFlag = true;
			
			dynamic Target = context.GetObject("Target");
			
			// Testing haltFlag first skips the type check once the action has failed.
			if ( haltFlag == false && !CommFactory.IsOfType(Target.GetType(), "EditorViewSpec") )
				haltFlag = true;
			
			if ( haltFlag == false )
			{
				IGuiSetupAid setupAid = Target.GetGuiAid();
				dynamic frontCopy = setupAid.GetFrontCopy(context);
				if ( !CommFactory.IsOfType(frontCopy.GetType(), "IMacroComm") )
					haltFlag = true;
			}
			
			if ( haltFlag )
				return false;
			
			return true;
		}
		public override void DoWork(ICommContext context)
		{
			dynamic Target = context.GetObject("Target");

			IGuiSetupAid setupAid = Target.GetGuiAid();
			dynamic frontCopy = setupAid.GetFrontCopy(context);
			// DoWork repeats only this front-copy check, returning without touching either view
			// when it fails.
			if ( !CommFactory.IsOfType(frontCopy.GetType(), "IMacroComm") )
				return;
			
			dynamic cVSpec = setupAid.GetContainerViewSpec("General", context);
			// Each view is reset, refreshed and laid out in that order, so layout runs on the
			// refreshed values.
			cVSpec.MinimalReset(context, true);
			cVSpec.RefreshValues(context, true);
			cVSpec.PerformLayout(context, true);
			
			dynamic iVSpec = setupAid.GetContainerViewSpec("Inputs", context);
			iVSpec.MinimalReset(context, true);
			iVSpec.RefreshValues(context, true);
			iVSpec.PerformLayout(context, true);
		}
	} // class MacroEditorRefresh
} // namespace
