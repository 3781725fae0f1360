/*
 * Rebuilds a cutout editor's temporary fields after an editor view refreshes its values. CanRun
 * admits only the "PostRefreshValues" rule action on an EditorViewSpec target whose front copy is
 * a Cutout. DoWork reads size and translation through EditorAid.Data, derives a start point, and
 * writes start point and size through EditorAid.Temp. It then refreshes snapping and resets and
 * refreshes the Geometry and Advanced containers.
 */
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
    [CompiledScriptAttribute("CutoutEditorRefresh")]
    public class CutoutEditorRefresh : CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            // result marks a failed check, and the method returns its negation, so true means all
            // three checks passed.
            bool result = false;
            dynamic action = context.GetDataItem("RuleAction");
            if(!Equals(action, "PostRefreshValues"))
            {
                result = true;
            }
            dynamic target = context.GetObject("Target");
            // The target's type is tested only when the action matched.
            if(result == false && (!CommFactory.IsOfType(target.GetType(), "EditorViewSpec")))
            {
                result = true;
            }
            if(result == false)
            {
                // GetFrontCopy is reached only once the target is known to be an EditorViewSpec.
                dynamic frontCopy = ((IGuiSetupAid)target.GetGuiAid()).GetFrontCopy(context);
                if(!CommFactory.IsOfType(frontCopy.GetType(), "Cutout"))
                {
                    result = true;
                }
            }
            return !result;
        }
        public override void DoWork(ICommContext context)
        {
            dynamic target = context.GetObject("Target");
            IGuiSetupAid guiAid = target.GetGuiAid();
            dynamic frontCopy = guiAid.GetFrontCopy(context);
            // DoWork repeats the Cutout check, so a call for any other type does nothing.
            if((!CommFactory.IsOfType(frontCopy.GetType(), "Cutout")))
            {
                return;
            }
            dynamic dx = EditorAid.Data(guiAid, "Size.X", context).Value;
            dynamic dz = EditorAid.Data(guiAid, "Size.Z", context).Value;
            dynamic x = EditorAid.Data(guiAid, "Transform.Translation.X", context).Value;
            dynamic z = EditorAid.Data(guiAid, "Transform.Translation.Z", context).Value;
            // The translation is treated as the centre, giving the low corner: X 10 with Size.X 4
            // gives start point X 8.
            dynamic handlePrefX = x - dx * 0.5;
            dynamic handlePrefZ = z - dz * 0.5;
            EditorAid.Temp(guiAid, "Start Point X", context).Value = handlePrefX;
            EditorAid.Temp(guiAid, "Start Point Z", context).Value = handlePrefZ;
            EditorAid.Temp(guiAid, "Size X", context).Value = dx;
            EditorAid.Temp(guiAid, "Size Z", context).Value = dz;
            EditorSnap.Refresh(guiAid, frontCopy, context);
            dynamic containerGeometry = guiAid.GetContainerViewSpec("Geometry", context);
            containerGeometry.Reset(context, true);
            containerGeometry.RefreshValues(context, true);
            dynamic containerAdvanced = guiAid.GetContainerViewSpec("Advanced", context);
            containerAdvanced.Reset(context, true);
            containerAdvanced.RefreshValues(context, true);
        }
    }
}
