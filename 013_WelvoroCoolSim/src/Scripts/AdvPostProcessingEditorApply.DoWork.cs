/*
 * Copies the settings a user edited in a post-processing editor into the editor's front copy, then
 * rebuilds that copy's temperature, pressure and velocity contour lists. The GUI setup aid comes
 * from the "Target" object and supplies two stores: Data entries for persistent settings and Temp
 * entries for per-contour editor fields. Each of the three contour kinds follows the same
 * sequence: optionally clear visibility flags, clamp the count to 1..10, write the count back,
 * push each contour's axis, value and visibility into the front copy, then remove data past the
 * count. The run ends by copying the scale ranges and requesting a refresh from the copy.
 */
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.RSFLib;
using System.Collections.Generic;

using Welvoro.Graphics.Interfaces;

namespace Welvoro.CoolSim.Scripts{
    public partial class AdvPostProcessingEditorApply : CompiledScriptEntry{
        /// <summary>
        /// Runs when the editor applies its changes. All settings come through the GUI aid tied to
        /// the "Target" object in the context.
        /// </summary>
        public override void DoWork(ICommContext context){
            // The root document is used only to reach the room, whose bounds are read further
            // down.
            dynamic rootDoc = context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
            dynamic target = context.GetObject("Target");

            // The aid is the single source for both the Data and Temp entries read below and for
            // the front copy.
            IGuiSetupAid guiSetupAid = target.GetGuiAid();
            dynamic room = rootDoc.GetRoom();
            // If the front copy is not an AdvPostProcessingComm, the method returns before any
            // editor value is read or written.
            dynamic frontCopy = guiSetupAid.GetFrontCopy(context);

            //1. visible/invisible
            if (!CommFactory.IsOfType(frontCopy.GetType(), "AdvPostProcessingComm"))
                return;

            // These four on/off flags are read before any contour work because the visibility
            // resets below depend on them.
            dynamic cloudON = EditorAid.Data(guiSetupAid, "CloudON", context).Value;
            dynamic animationON = EditorAid.Data(guiSetupAid, "AnimationON", context).Value;
            dynamic useAdvancePostProcessing = EditorAid.Data(guiSetupAid, "UseAdvancePostProcessing", context).Value;
            dynamic velocityContourON = EditorAid.Data(guiSetupAid, "VelocityContourON", context).Value;

            frontCopy.VelocityContourON.Value = velocityContourON;
            frontCopy.UseAdvancePostProcessing.Value = useAdvancePostProcessing;
            frontCopy.AnimationON.Value = animationON;
            frontCopy.CloudON.Value = cloudON;

            //2. number of contours, increasing the number of contours ani decreasing them
            frontCopy = guiSetupAid.GetFrontCopy(context);
            // The front copy is fetched again just above, and the contour count is then read
            // through its string indexer before clamping.
            int numberOfTempContour = (int)frontCopy["NumberOfTempContour"].Value;

            // When advanced post-processing is off, each visibleT_i flag is forced to false. This
            // loop uses the raw stored count, so a stored 12 resets visibleT_0 through
            // visibleT_11, including indices above the clamp.
            if (!Py.Truth(useAdvancePostProcessing)){
                for (int i = 0; i < numberOfTempContour; i++){
                    dynamic visibleT = EditorAid.Temp(guiSetupAid, "visibleT_" + i.ToString(), context).Value;
                    if (Py.Truth(visibleT)){
                        EditorAid.Temp(guiSetupAid, "visibleT_" + i.ToString(), context).Value = false;
                    }
                }
            }
            // Clamps the count to 1..10. For example, 15 becomes 10, and 0 or -3 becomes 1, so at
            // least one temperature contour is always built.
            if (numberOfTempContour > 10)
                numberOfTempContour = 10;
            else if (numberOfTempContour <= 0)
                numberOfTempContour = 1;
            // The clamped count is written to both the Temp store and the front copy so the two
            // stay in agreement.
            EditorAid.Temp(guiSetupAid, "tempNumberOfTempContour", context).Value = numberOfTempContour;
            frontCopy["NumberOfTempContour"].Value = numberOfTempContour;
            var roomBounds = room.GetRoomBounds(context);
            var height = roomBounds.Second.Y - roomBounds.First.Y;
            var width = roomBounds.Second.X - roomBounds.First.X;
            var depth = roomBounds.Second.Z - roomBounds.First.Z;
            frontCopy.display(context);
            for (int i = 0; i < numberOfTempContour; i++){
                // Each index has three Temp fields. For i = 2 they are AxisT_2, ValueT_2 and
                // visibleT_2, read in that order, so values[0] is the axis, values[1] is the value
                // and values[2] is the visibility.
                List<string> names = new List<string>() { "AxisT_" + i.ToString(), "ValueT_" + i.ToString(), "visibleT_" + i.ToString() };
                List<dynamic> values = new List<dynamic>();
                for (int j = 0; j < 3; j++){
                    values.Add(EditorAid.Temp(guiSetupAid, names[j], context).Value);
                }
                // For temperature, MakePlotData runs before SetContourData. The pressure and
                // velocity loops call the two in the reverse order.
                frontCopy.MakePlotData(i, numberOfTempContour, "Temprature", values[0], values[1], values[2], context);
                frontCopy.SetContourData("Temprature", i, values[0], values[1], values[2], context);
                // Each value is written back to the same Temp entry it was read from.
                EditorAid.Temp(guiSetupAid, names[0], context).Value = values[0];
                EditorAid.Temp(guiSetupAid, names[1], context).Value = values[1];
                EditorAid.Temp(guiSetupAid, names[2], context).Value = values[2];
            }

            // Called with the clamped count only after indices 0 through count-1 have all been
            // set.
            frontCopy.RemoveContourData("Temprature", numberOfTempContour, context);
            int numberOfPressureContour = (int)frontCopy["NumberOfPressureContour"].Value;
            //pressure
            if (!Py.Truth(useAdvancePostProcessing)){
                // Pressure visibility is reset under the same useAdvancePostProcessing condition
                // as temperature, again over the unclamped count.
                for (int i = 0; i < numberOfPressureContour; i++){
                    dynamic visibleP = EditorAid.Temp(guiSetupAid, "visibleP_" + i.ToString(), context).Value;
                    if (Py.Truth(visibleP)){
                        EditorAid.Temp(guiSetupAid, "visibleP_" + i.ToString(), context).Value = false;
                    }
                }
            }
            // Same 1..10 clamp as for temperature.
            if (numberOfPressureContour > 10)
                numberOfPressureContour = 10;
            else if (numberOfPressureContour <= 0)
                numberOfPressureContour = 1;
            EditorAid.Temp(guiSetupAid, "tempNumberOfPressureContour", context).Value = numberOfPressureContour;
            frontCopy["NumberOfPressureContour"].Value = numberOfPressureContour;
            for (int i = 0; i < numberOfPressureContour; i++){
                List<string> names = new List<string>() { "AxisP_" + i.ToString(), "ValueP_" + i.ToString(), "visibleP_" + i.ToString() };
                List<dynamic> values = new List<dynamic>();
                for (int j = 0; j < 3; j++){
                    values.Add(EditorAid.Temp(guiSetupAid, names[j], context).Value);
                }
                // Here SetContourData runs before MakePlotData.
                frontCopy.SetContourData("Pressure", i, values[0], values[1], values[2], context);
                frontCopy.MakePlotData(i, numberOfPressureContour, "Pressure", values[0], values[1], values[2], context);
                EditorAid.Temp(guiSetupAid, names[0], context).Value = values[0];
                EditorAid.Temp(guiSetupAid, names[1], context).Value = values[1];
                EditorAid.Temp(guiSetupAid, names[2], context).Value = values[2];
            }

            frontCopy.RemoveContourData("Pressure", numberOfPressureContour, context);
            int numberOfAirVelocityContour = (int)frontCopy["NumberOfAirVelocityContour"].Value;

            //velocity

            if (!Py.Truth(velocityContourON)){
                // Velocity visibility is reset when velocityContourON is off, not when
                // useAdvancePostProcessing is off.
                for (int i = 0; i < numberOfAirVelocityContour; i++){
                    dynamic visibleV = EditorAid.Temp(guiSetupAid, "visibleV_" + i.ToString(), context).Value;
                    if (Py.Truth(visibleV)){
                        EditorAid.Temp(guiSetupAid, "visibleV_" + i.ToString(), context).Value = false;
                    }
                }
            }
            // Same 1..10 clamp, so a stored 0 still yields one velocity contour.
            if (numberOfAirVelocityContour > 10)
                numberOfAirVelocityContour = 10;
            else if (numberOfAirVelocityContour <= 0)
                numberOfAirVelocityContour = 1;
            EditorAid.Temp(guiSetupAid, "tempNumberOfAirVelocityContour", context).Value = numberOfAirVelocityContour;
            frontCopy["NumberOfAirVelocityContour"].Value = numberOfAirVelocityContour;
            for (int i = 0; i < numberOfAirVelocityContour; i++){
                List<string> names = new List<string>() { "AxisV_" + i.ToString(), "ValueV_" + i.ToString(), "visibleV_" + i.ToString() };
                List<dynamic> values = new List<dynamic>();
                for (int j = 0; j < 3; j++){
                    values.Add(EditorAid.Temp(guiSetupAid, names[j], context).Value);
                }
                frontCopy.SetContourData("Velocity", i, values[0], values[1], values[2], context);
                frontCopy.MakePlotData(i, numberOfAirVelocityContour, "Velocity", values[0], values[1], values[2], context);
                EditorAid.Temp(guiSetupAid, names[0], context).Value = values[0];
                EditorAid.Temp(guiSetupAid, names[1], context).Value = values[1];
                EditorAid.Temp(guiSetupAid, names[2], context).Value = values[2];
            }

            frontCopy.RemoveContourData("Velocity", numberOfAirVelocityContour, context);



            //3. temprature
            dynamic minTemprature = EditorAid.Data(guiSetupAid, "MinTemperature", context).Value;
            // The min, max and auto-scale settings for each quantity are read from Data entries
            // only after all contour lists have been rebuilt, and are then copied onto the
            // matching front-copy properties.
            dynamic maxTemprature = EditorAid.Data(guiSetupAid, "MaxTemperature", context).Value;
            dynamic tempratureAutoScale = EditorAid.Data(guiSetupAid, "TemperatureAutoScale", context).Value;
            //4. pressure
            dynamic minPressure = EditorAid.Data(guiSetupAid, "MinPressure", context).Value;
            dynamic maxPressure = EditorAid.Data(guiSetupAid, "MaxPressure", context).Value;
            dynamic pressureAutoScale = EditorAid.Data(guiSetupAid, "PressureAutoScale", context).Value;
            // The reference pressure is carried across alongside the pressure range.
            dynamic referencePressure = EditorAid.Data(guiSetupAid, "ReferencePressure", context).Value;
            //5. velocity
            dynamic pathlines = EditorAid.Data(guiSetupAid, "Pathlines", context).Value;
            dynamic minVelocity = EditorAid.Data(guiSetupAid, "MinVelocity", context).Value;
            dynamic maxVelocity = EditorAid.Data(guiSetupAid, "MaxVelocity", context).Value;
            dynamic airVelocityAutoScale = EditorAid.Data(guiSetupAid, "AirVelocityAutoScale", context).Value;

            //3. temprature
            frontCopy.TemperatureAutoScale.Value = tempratureAutoScale;
            frontCopy.MinTemperature.Value = minTemprature;
            frontCopy.MaxTemperature.Value = maxTemprature;

            //4. pressure
            frontCopy.PressureAutoScale.Value = pressureAutoScale;
            frontCopy.MinPressure.Value = minPressure;
            frontCopy.MaxPressure.Value = maxPressure;
            frontCopy.ReferencePressure.Value = referencePressure;
            //5. velocity
            frontCopy.Pathlines.Value = pathlines;
            frontCopy.AirVelocityAutoScale.Value = airVelocityAutoScale;
            frontCopy.MinVelocity.Value = minVelocity;
            frontCopy.MaxVelocity.Value = maxVelocity;
            // RefreshAll is a one-shot Temp flag. When it is set, it is cleared here so it does
            // not persist into the next apply.
            if (Py.Truth(EditorAid.Temp(guiSetupAid, "RefreshAll", context).Value)){
                EditorAid.Temp(guiSetupAid, "RefreshAll", context).Value = false;
                guiSetupAid.ScriptRequestsRefresh = false;
                guiSetupAid.ScriptRequestsRefreshFromCopy = true;
            }
            // Every run that gets past the type check ends with ScriptRequestsRefresh false and
            // ScriptRequestsRefreshFromCopy true, whether or not RefreshAll was set.
            guiSetupAid.ScriptRequestsRefresh = false;
            guiSetupAid.ScriptRequestsRefreshFromCopy = true;

        }


    }
}
