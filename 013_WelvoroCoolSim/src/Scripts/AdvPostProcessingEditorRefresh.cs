/*
 * Fills an editor's temp fields from an advanced post-processing front copy after its values are
 * refreshed, then sets which fields and tabs can be used. CanRun admits only the PostRefreshValues
 * rule action on an EditorViewSpec target whose front copy is an AdvPostProcessingComm. DoWork
 * checks the copy type again and loads the slices of the three quantities through refreshSlices.
 * It then copies the scale and pathline values and enables fields from the copy's switches. Only
 * after that does it refresh the groups and show or hide the contour tabs.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
    [CompiledScript("AdvPostProcessingEditorRefresh")]
    public partial class AdvPostProcessingEditorRefresh : CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            // The flag marks a failed check, and each later check runs only while none has failed.
            // The method returns its negation, so it is true only when all three checks pass.
            var result = false;
            dynamic ruleAction = context.GetDataItem("RuleAction");
            if (!Equals(ruleAction, "PostRefreshValues"))
            {
                result = true;
            }

            dynamic target = context.GetObject("Target");
            // The short-circuit skips the type test, and its call on the target, once the rule
            // action has already failed.
            if (!result && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))
            {
                result = true;
            }

            if (!result)
            {
                // The front copy is fetched only for an EditorViewSpec target under the
                // PostRefreshValues action.
                dynamic frontCopy = ((IGuiSetupAid)target.GetGuiAid()).GetFrontCopy(context);
                if (!CommFactory.IsOfType(frontCopy.GetType(), "AdvPostProcessingComm"))
                {
                    result = true;
                }
            }

            return !result;
        }

        /// <summary>
        /// Shows the front copy's slices in the editor: each contour count and, per slice, its
        /// axis, position and visibility; the scale limits are editable only without auto scale,
        /// and the slice tabs only with advanced post-processing on.
        /// </summary>
        public override void DoWork(ICommContext context)
        {
            dynamic target = context.GetObject("Target");
            IGuiSetupAid guiSetupAid = target.GetGuiAid();
            dynamic frontCopy = guiSetupAid.GetFrontCopy(context);
            // Repeats the CanRun type check, so for any other kind of copy no field or group is
            // changed.
            if (!CommFactory.IsOfType(frontCopy.GetType(), "AdvPostProcessingComm"))
                return;

            // Each call handles one quantity. The suffix builds the per-slice field names, and the
            // table name picks the grid that is sized to the slice count.
            refreshSlices(guiSetupAid, frontCopy, "Temprature", "NumberOfTempContour", "tempNumberOfTempContour", "T", "AxisTableTemp", context);
            refreshSlices(guiSetupAid, frontCopy, "Pressure", "NumberOfPressureContour", "tempNumberOfPressureContour", "P", "AxisTablePressure", context);
            refreshSlices(guiSetupAid, frontCopy, "Velocity", "NumberOfAirVelocityContour", "tempNumberOfAirVelocityContour", "V", "AxisTableAirVelocity", context);

            // The scales and pathlines are edited in temp, which Apply writes back to the copy, so
            // they start from the copy's own values.
            EditorAid.Temp(guiSetupAid, "TemperatureAutoScale", context).Value = frontCopy.TemperatureAutoScale.Value;
            EditorAid.Temp(guiSetupAid, "MinTemperature", context).Value = frontCopy.MinTemperature.Value;
            EditorAid.Temp(guiSetupAid, "MaxTemperature", context).Value = frontCopy.MaxTemperature.Value;
            EditorAid.Temp(guiSetupAid, "PressureAutoScale", context).Value = frontCopy.PressureAutoScale.Value;
            EditorAid.Temp(guiSetupAid, "MinPressure", context).Value = frontCopy.MinPressure.Value;
            EditorAid.Temp(guiSetupAid, "MaxPressure", context).Value = frontCopy.MaxPressure.Value;
            EditorAid.Temp(guiSetupAid, "ReferencePressure", context).Value = frontCopy.ReferencePressure.Value;
            EditorAid.Temp(guiSetupAid, "Pathlines", context).Value = frontCopy.Pathlines.Value;
            EditorAid.Temp(guiSetupAid, "AirVelocityAutoScale", context).Value = frontCopy.AirVelocityAutoScale.Value;
            EditorAid.Temp(guiSetupAid, "MinVelocity", context).Value = frontCopy.MinVelocity.Value;
            EditorAid.Temp(guiSetupAid, "MaxVelocity", context).Value = frontCopy.MaxVelocity.Value;

            bool advanced = Py.Truth(frontCopy.UseAdvancePostProcessing.Value);
            // A limit is editable only when its quantity's auto scale is off; for example,
            // TemperatureAutoScale true disables both temperature limits.
            EditorAid.Enable(guiSetupAid, "MinTemperature", !Py.Truth(frontCopy.TemperatureAutoScale.Value), context);
            EditorAid.Enable(guiSetupAid, "MaxTemperature", !Py.Truth(frontCopy.TemperatureAutoScale.Value), context);
            EditorAid.Enable(guiSetupAid, "MinPressure", !Py.Truth(frontCopy.PressureAutoScale.Value), context);
            EditorAid.Enable(guiSetupAid, "MaxPressure", !Py.Truth(frontCopy.PressureAutoScale.Value), context);
            EditorAid.Enable(guiSetupAid, "MinVelocity", !Py.Truth(frontCopy.AirVelocityAutoScale.Value), context);
            EditorAid.Enable(guiSetupAid, "MaxVelocity", !Py.Truth(frontCopy.AirVelocityAutoScale.Value), context);
            EditorAid.Enable(guiSetupAid, "CloudON", advanced, context);
            EditorAid.Enable(guiSetupAid, "AnimationON", advanced, context);
            // Refreshed once enabled, so the fields show whether they can be changed.
            EditorAid.RefreshGroups(guiSetupAid, context, "General", "Contour Plots and Pathlines");

            foreach (string name in new[] { "Temperature Contour", "Pressure Contour", "Air Velocity Contour" })
            {
                dynamic group = guiSetupAid.GetContainerViewSpec(name, context);
                if (group == null)
                    continue;
                // The velocity tab also needs its own switch.
                group.Visible = advanced && (name != "Air Velocity Contour" || Py.Truth(frontCopy.VelocityContourON.Value));
                group.RefreshValues(context, true);
            }
        }

        private static void refreshSlices(IGuiSetupAid guiSetupAid, dynamic frontCopy, string dataType, string countName, string tempCountName, string suffix, string tableName, ICommContext context)
        {
            // A quantity without a temp count field is skipped entirely, so its slices and its
            // table stay as they were.
            if (!guiSetupAid.HasTemp(tempCountName, context))
                return;
            // The count comes from the copy's own field, and it bounds both the loop and the
            // table's row limit.
            int count = (int)frontCopy[countName].Value;
            EditorAid.Temp(guiSetupAid, tempCountName, context).Value = count;
            for (int i = 0; i < count; i++)
            {
                dynamic data = frontCopy.GetContourData(dataType, i, context);
                // Only the axis field is checked for existence; for suffix T and i = 2 the names
                // are AxisT_2, ValueT_2 and visibleT_2. A slice with no contour data keeps its old
                // temp values.
                if (data == null || !guiSetupAid.HasTemp("Axis" + suffix + "_" + i.ToString(), context))
                    continue;
                EditorAid.Temp(guiSetupAid, "Axis" + suffix + "_" + i.ToString(), context).Value = data.Axis.Value;
                EditorAid.Temp(guiSetupAid, "Value" + suffix + "_" + i.ToString(), context).Value = data.SliceValue.Value;
                EditorAid.Temp(guiSetupAid, "visible" + suffix + "_" + i.ToString(), context).Value = data.Visible.Value;
            }
            // The slice table is built on its first refresh and shows one row for each slice.
            dynamic table = guiSetupAid.GetContainerViewSpec(tableName, context);
            if (table != null)
            {
                // A count of zero runs no loop iterations and sets the table to show no rows.
                table.MaximumVisibleRows = count;
                table.DoRefresh(context);
            }
        }

    }
}
