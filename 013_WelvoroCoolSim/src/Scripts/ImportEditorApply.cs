/*
 * Copies an editor view's entered values onto its front copy when a rule applies values to an
 * import. CanRun admits only a "RuleAction" of "ApplyValues", an EditorViewSpec target and an
 * ImportComm front copy. DoWork reads the editor's temp values through EditorAid, writes the file
 * paths back through the GUI aid and sets placement, transform type and input type on the front
 * copy. It then asks for a refresh from that copy.
 */
using System.Windows.Forms;
using Welvoro.RSFLib;
using Welvoro.Comm;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Guids;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
			
namespace Welvoro.CoolSim.Scripts
{			
	[CompiledScript("ImportEditorApply")]		
	public class ImportEditorApply :  CompiledScriptEntry 
	{
        public override bool CanRun(ICommContext context)
        {
            
			// This flag means "reject". Later checks run only while it is false, and the method
			// returns its negation, so all three conditions must hold.
			bool returnValue=false;
			
			dynamic ruleAction=context.GetDataItem("RuleAction");
			if ((!Equals(ruleAction,"ApplyValues")))
			{
				returnValue=true;
			}
			
			dynamic target=context.GetObject("Target");
			if (!returnValue && (!Welvoro.Comm.Base.CommFactory.IsOfType(target.GetType(), "EditorViewSpec")))
			{
				returnValue=true;
			}
			
			if (!returnValue)
			{
				// This is reached only for an EditorViewSpec target, so GetGuiAid is never called
				// on other target types.
				dynamic frontCopy = ((IGuiSetupAid)target.GetGuiAid()).GetFrontCopy(context);
				if ((!Welvoro.Comm.Base.CommFactory.IsOfType(frontCopy.GetType(), "ImportComm")))
				{
					returnValue=true;
				}
			}
			
			return (!returnValue);
        }

		public override void DoWork(ICommContext context)
		{
			dynamic target = context.GetObject("Target");
			dynamic currentApp = context.CurrentApplication;
			var app = context.CurrentMainApplication;
			
			dynamic rootDocument=currentApp.Session.CurrentContext.CurrentRootDocument;
			
			IGuiSetupAid guiAid = (IGuiSetupAid)target.GetGuiAid();
			dynamic frontCopy = guiAid.GetFrontCopy(context);
			
			// This repeats CanRun's third check: without an ImportComm front copy nothing is
			// changed.
			if((!Welvoro.Comm.Base.CommFactory.IsOfType(frontCopy.GetType(), "ImportComm")))
			return;
			
			dynamic csv=EditorAid.Temp(guiAid,"CSV",context);
			dynamic xml=EditorAid.Temp(guiAid,"XML",context);
			dynamic xsl=EditorAid.Temp(guiAid,"XSL",context);
			dynamic direct=EditorAid.Temp(guiAid,"Direct",context);
			dynamic ignoreRootInXML=EditorAid.Temp(guiAid,"IgnoreRootInXML",context);
			
			// Both temp values are cast to bool, so a non-bool Value throws here before anything
			// is written.
			bool isCsv=(bool)csv.Value;
			bool isDirect=(bool)direct.Value;
			
			dynamic inputValue=EditorAid.Temp(guiAid, "Input File", context);
			guiAid.SetData("InputFilePath",inputValue.Value, context);
			dynamic transformValue=EditorAid.Temp(guiAid, "Transform File", context);
			guiAid.SetData("TransformFilePath",transformValue.Value, context);
			
			// CSV imports take the parent path from "Placement"; for example, with CSV false it
			// comes from "XMLPlacement".
			if(isCsv) {
			dynamic placementValue=EditorAid.Temp(guiAid, "Placement", context);
			frontCopy.ParentPath=placementValue.Value;
			} else {
			dynamic xmlPlacementValue=EditorAid.Temp(guiAid, "XMLPlacement", context);
			frontCopy.ParentPath=xmlPlacementValue.Value;
			}
			frontCopy.IgnoreParentInXML=EditorAid.Temp(guiAid, "IgnoreRootInXML", context).Value;
			
			EditorAid.Data(guiAid,"TransformType",context);
			EditorAid.Data(guiAid,"ImportInputType",context);
			
			// Each flag picks one of two enum values: Direct or else XSL here, then CSV or else
			// XML below.
			if(isDirect) {
			frontCopy.TransformType=ImportCommTransformType.Direct;
			} else {
			frontCopy.TransformType=ImportCommTransformType.XSL;
			}
			
			if(isCsv) {
			frontCopy.ImportInputType=ImportCommInputType.CSV;
			} else {
			frontCopy.ImportInputType=ImportCommInputType.XML;
			}
			
			// This requests a refresh from the edited copy instead of a plain refresh.
			guiAid.ScriptRequestsRefresh=false;
			guiAid.ScriptRequestsRefreshFromCopy=true;
		}
	}
}
