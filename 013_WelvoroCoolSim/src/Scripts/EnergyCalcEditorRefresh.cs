/*
 * Keeps an editor's yes/no radio pair and two containers in line with the "Use Measured Values"
 * field of an energy-results object after a PostRefreshValues rule. CanRun gates on the rule
 * action, an EditorViewSpec target and the type of its front copy. DoWork rechecks the front copy,
 * then writes the radios, views and containers.
 */
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Graphics;
using Welvoro.CoolSimRSFLib;
namespace Welvoro.CoolSim.Scripts
{
    [CompiledScriptAttribute("EnergyCalcEditorRefresh")]
    public class EnergyCalcEditorRefresh : CompiledScriptEntry
    {	
		public override bool CanRun(ICommContext context)
        {   
            bool flag = false;
            dynamic action = context.GetDataItem("RuleAction"); 
            if(!Equals(action, "PostRefreshValues")) { flag = true; }
            dynamic target = context.GetObject("Target");	
            // Each check runs only while flag is still false, so a failed earlier check skips the
            // later ones.
            if(!flag && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec")) { flag = true; }
            if(!flag)
            {   
                dynamic frontCopy = ((IGuiSetupAid)target.GetGuiAid()).GetFrontCopy(context);
                if(!CommFactory.IsOfType(frontCopy.GetType(), "EnergyResultsComm")) { flag = true; }
            }

            return !flag;
        }
        
		public override void DoWork(ICommContext context)
        {
		    dynamic target = context.GetObject("Target");	
            IGuiSetupAid guiAid = (IGuiSetupAid)target.GetGuiAid();
            dynamic frontCopy = guiAid.GetFrontCopy(context);
            // DoWork repeats this check, so calling it without CanRun leaves the editor untouched.
            if(!CommFactory.IsOfType(frontCopy.GetType(), "EnergyResultsComm"))
            {   return; }
    // Opposite values go to YesRadio and NoRadio, so only one of the pair is set.
    var use = frontCopy["Use Measured Values"].Value;
    EditorAid.Temp(guiAid, "YesRadio", context).Value = use; 
    EditorAid.Temp(guiAid, "NoRadio", context).Value = !use; 
	dynamic yesView = guiAid.GetCachedViewSpec("YesRadio", context); 
	dynamic noView = guiAid.GetCachedViewSpec("NoRadio", context); 
    yesView.Checked = use;
    noView.Checked = !use;
    guiAid.GetContainerViewSpec("YesOnUseMeasured", context).Visible = Py.Truth(use); 
    guiAid.GetContainerViewSpec("NoOnUseMeasured", context).Visible = !Py.Truth(use);
     // The reset and the CultureName refresh come last, after every value and visibility is
     // written.
     target.MinimalReset(context, true);    guiAid.GetCachedViewSpec("CultureName", context).RefreshValues(context, true);
	}
    }
}
