namespace Welvoro.CoolSim.Scripts;

using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Scripting;
using Welvoro.Comm.Maths;
using Welvoro.Comm.Utils;

using System;
using System.Data;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Windows.Forms;

[CompiledScript("CutoutEditorValidate")]
public class CutoutEditorValidate : CompiledScriptEntry
{
	public override Boolean CanRun(ICommContext context)
	{
		Boolean ok = false;
		dynamic _ra_ = context.GetDataItem("RuleAction");
		// The flag is inverted: true means the script must not run, so CanRun is true only when
		// the action is "ValidateValues" and the target is an EditorViewSpec.
		if(!Equals(_ra_, "ValidateValues")) ok = true;
		dynamic target = context.GetObject("Target");
		// The type check runs only while the flag is still false, so other actions skip it.
		if(!ok && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec")) ok = true;
		return(!ok); }

	public override void DoWork(ICommContext context)
	{
		dynamic target = context.GetObject("Target");
		IGuiSetupAid aid = target.GetGuiAid();
		dynamic cutout = aid.GetFrontCopy(context);
		// Validation stops here unless the front copy is a Cutout.
		if(!CommFactory.IsOfType(cutout.GetType(), "Cutout")) return;
		dynamic cobj = context.GetObject("ViewThatChanged");
		if(cobj != null ) return;
	}
}

/// <summary>
/// Extension shorthands that pass straight through to the setup aid.
/// </summary>
internal static class EditorAid
{
	public static Object Data(this IGuiSetupAid aid, String path, ICommContext context)
	{
		return aid.GetData(path, context);
	}
	public static Object Temp(this IGuiSetupAid aid, String name, ICommContext context)
	{
		return aid.GetFromTemp(name, context);
	}
}
