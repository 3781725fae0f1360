/*
 * Applies the values typed into a cutout editor to the cutout being edited. CanRun accepts only
 * the "ApplyValues" rule action on an "EditorViewSpec" target whose front copy is a "Cutout".
 * DoWork writes the editor's size and start point into that copy, with the translation set to the
 * cutout's center. It then calls Repair on the copy and compares position and size before and
 * after, warning once if Repair changed them. Finally it asks the editor to refresh from the copy.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.CoolSim.Scripts
{
    [CompiledScript("CutoutEditorApply")]
    public class CutoutEditorApply: CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            var err = false;
	        var action = context.GetDataItem("RuleAction");
            if (!(Equals(action, "ApplyValues"))) err = true;
	        dynamic o = context.GetObject("Target");
	        if (!err && (o == null || !CommFactory.IsOfType(o.GetType(), "EditorViewSpec"))) err = true;
	        // Returning here before GetGuiAid keeps that call off a null or wrong-typed target.
	        if (err) return false;
	        IGuiSetupAid setupAid = o.GetGuiAid();
	        var addIn = setupAid.GetFrontCopy(context);
	        if (!err && !CommFactory.IsOfType(addIn.GetType(), "Cutout")) err = true;
            return !err;
        }

        public override void DoWork(ICommContext context)
        {
            dynamic o = context.GetObject("Target");
	        IGuiSetupAid setupAid = o.GetGuiAid();
	        dynamic addIn = setupAid.GetFrontCopy(context);
	        // The type is checked again here, and nothing is changed when the front copy is not a
	        // Cutout.
	        if (!CommFactory.IsOfType(addIn.GetType(), "Cutout")) return;
	        
            //Apply values in Cutout editor script here:
	        EditorSnap.Apply(setupAid, addIn, context);
            var sizeX = EditorAid.Temp(setupAid, "Size X", context);
            var sizeZ = EditorAid.Temp(setupAid, "Size Z", context);
            var dataSizeX = EditorAid.Data(setupAid, "Size.X", context);
            var dataSizeZ = EditorAid.Data(setupAid, "Size.Z", context);
            dataSizeX.PreferredUnits = sizeX.PreferredUnits;
            dataSizeZ.PreferredUnits = sizeZ.PreferredUnits;
            // A negative editor size means keep the stored size: for example, Size X of -1 with a
            // stored 2.0 becomes 2.0, which is then written back unchanged.
            if (sizeX.Value < 0) {
                sizeX.Value = dataSizeX.Value;
            }
            if (sizeZ.Value < 0) {
                sizeZ.Value = dataSizeZ.Value;
            }
            dataSizeX.Value = sizeX.Value;
            dataSizeZ.Value = sizeZ.Value;
            var translationX = EditorAid.Data(setupAid, "Transform.Translation.X", context);
            var translationZ = EditorAid.Data(setupAid, "Transform.Translation.Z", context);
            var startPointX = EditorAid.Temp(setupAid, "Start Point X", context);
            var startPointZ = EditorAid.Temp(setupAid, "Start Point Z", context);
            // Negative start points are clamped to 0 before they feed the translation below.
            if (startPointX.Value < 0) {
                startPointX.Value = 0;
            }
            if (startPointZ.Value < 0) {
                startPointZ.Value = 0;
            }
            translationX.PreferredUnits = startPointX.PreferredUnits;
            translationZ.PreferredUnits = startPointZ.PreferredUnits;
            translationX.Value = startPointX.Value;
            translationZ.Value = startPointZ.Value;
            // Translation holds the center rather than the start: a start point of 1.0 and a size
            // of 2.0 give 2.0 * 0.5 + 1.0 = 2.0.
            translationX.Value = sizeX.Value * 0.5 + startPointX.Value;
            translationZ.Value = sizeZ.Value * 0.5 + startPointZ.Value;
            
            // Snapshot position and size before repair.
            var startPoint = new double[4];
            startPoint[0] = addIn.Transform.Translation.X.Value;
            startPoint[1] = addIn.Transform.Translation.Z.Value;
            startPoint[2] = addIn.Size.X.Value;
            startPoint[3] = addIn.Size.Z.Value;
            // Repair receives an empty options dictionary and may change translation or size,
            // which the comparison below detects.
            addIn.Repair(new Dictionary<string, object>(), context);

            var last = new double[4];
            last[0] = addIn.Transform.Translation.X.Value;
            last[1] = addIn.Transform.Translation.Z.Value;
            last[2] = addIn.Size.X.Value;
            last[3] = addIn.Size.Z.Value;

            for (var i = 0; i < startPoint.Length; i++) {
                // A change above 1e-9 in any of the four values counts, so float rounding alone
                // raises no warning, and the break keeps it to one warning.
                if (Math.Abs(last[i]-startPoint[i]) > 0.000000001) {
                    context.CurrentApplication.GetMessageLibrary().AddWarning("Cable cutout moved inside the room",  (string)addIn.Name + ": its Start Point and Size put it past the room walls, so it was moved inside, and trimmed if it was larger than the room. Check its position and size." , context);
                    break;
                }
            }
            
            // The editor is asked to refresh from the edited copy instead of through the plain
            // refresh.
            setupAid.ScriptRequestsRefresh = false;
            setupAid.ScriptRequestsRefreshFromCopy = true;
        }
    }
}
