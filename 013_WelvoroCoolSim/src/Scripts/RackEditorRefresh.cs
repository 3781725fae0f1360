/*
 * Gates the RackEditorRefresh script so it runs only after a PostRefreshValues rule action on an
 * editor view whose front object is a rack row.
 */
using System.Windows.Forms;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Graphics;
using System.Windows.Forms.Design;
using Welvoro.CoolSimRSFLib;
using Welvoro.RSFLib;

namespace Welvoro.CoolSim.Scripts
{
[CompiledScript("RackEditorRefresh")]
public partial class RackEditorRefresh : CompiledScriptEntry
{
	public override bool CanRun(ICommContext context)
	{
		// Each failed check sets blocking, and later checks are skipped once it is set.
		bool blocking = false;

		dynamic RuleActionObj = context.GetDataItem("RuleAction");
		if(!Equals(RuleActionObj, "PostRefreshValues")) 
			blocking = true;

		dynamic target = context.GetObject("Target");
		if(!blocking && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))
			blocking = true;

		// The GUI aid and its front copy are fetched only after both earlier checks pass, so a
		// non-editor target never reaches GetGuiAid.
		if(!blocking)
		{
			// Get the front object of the target view
			IGuiSetupAid GuiAid = target.GetGuiAid();
			dynamic GuiObject = GuiAid.GetFrontCopy(context);
			if(!CommFactory.IsOfType(GuiObject.GetType(), "RackRow"))
				blocking = true;
		}

		return !blocking;

	}
}
}
