namespace Welvoro.CoolSim.Scripts;

using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.Interfaces;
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
	public static dynamic Data(this IGuiSetupAid aid, String path, ICommContext context)
	{
		return aid.GetData(path, context);
	}
	public static dynamic Temp(this IGuiSetupAid aid, String name, ICommContext context)
	{
		return aid.GetFromTemp(name, context);
	}
	/// <summary>
	/// Enables or disables the view of a path, when the editor has one.
	/// </summary>
	public static void Enable(this IGuiSetupAid aid, String path, Boolean enabled, ICommContext context)
	{
		dynamic spec = aid.GetCachedViewSpec(path, context);
		if(spec != null) spec.Enabled = enabled;
	}
	/// <summary>
	/// Places the object from its "Start Point" fields and sizes it from its "End Point" fields,
	/// which hold its dimensions, keeping the units they show in; a dimension of zero keeps the
	/// object's own size.
	/// </summary>
	public static void PlaceFromStartAndSize(this IGuiSetupAid aid, ICommContext context)
	{
		foreach(String axis in new[] { "X", "Y", "Z" })
		{
			double size = Temp(aid, "End Point " + axis, context).Value;
			Data(aid, "Size." + axis, context).PreferredUnits = Temp(aid, "End Point " + axis, context).PreferredUnits;
			Data(aid, "Transform.Translation." + axis, context).PreferredUnits = Temp(aid, "Start Point " + axis, context).PreferredUnits;
			if(size > 0)
				Data(aid, "Size." + axis, context).Value = size;
			else
				size = Data(aid, "Size." + axis, context).Value;
			Data(aid, "Transform.Translation." + axis, context).Value = Temp(aid, "Start Point " + axis, context).Value + 0.5 * size;
		}
	}
	/// <summary>
	/// Shows the current values in each named tab the editor has, and which of its fields are
	/// enabled (a refresh alone leaves the controls as they were enabled).
	/// </summary>
	public static void RefreshGroups(this IGuiSetupAid aid, ICommContext context, params String[] names)
	{
		foreach(String name in names)
		{
			dynamic group = aid.GetContainerViewSpec(name, context);
			if(group == null) continue;
			group.MinimalReset(context, true);
			group.RefreshValues(context, true);
		}
	}
	/// <summary>
	/// The axis a unit vector points along, as "+X", "-Z" and so on; empty for a slanted one.
	/// </summary>
	public static String Direction(double x, double y, double z)
	{
		if(x > 0.5) return "+X";
		if(x < -0.5) return "-X";
		if(y > 0.5) return "+Y";
		if(y < -0.5) return "-Y";
		if(z > 0.5) return "+Z";
		if(z < -0.5) return "-Z";
		return "";
	}
}
