/*
 * Builds the editor for an advanced post-processing comm while a spec is being built. CanRun lets
 * the script run only when the rule action is BuildSpec and the target is an EditorViewSpec.
 * DoWork returns early unless the aid's front copy is an AdvPostProcessingComm. It then registers
 * labels and temporary values through the target's IGuiSetupAid, including numbered axis, position
 * and visibility slots for each slice kind, and adds five editor groups and an analyzer to the
 * target. addSliceTable binds table rows to those numbered slots by name, so the counts and name
 * patterns on both sides must agree.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
    /// <summary>
    /// Script entry found by the name in the attribute; CanRun gates DoWork, and neither keeps
    /// state between calls.
    /// </summary>
    [CompiledScript("AdvPostProcessingEditor")]
    public class AdvPostProcessingEditor :CompiledScriptEntry
    {
        /// <summary>
        /// Checks run in order behind one flag, so the target's type is tested only when the rule
        /// action has already matched.
        /// </summary>
        public override bool CanRun(ICommContext context)
        {
            bool cannotRun = false;
            // Only runs while building a spec
            dynamic ruleAction = context.GetDataItem("RuleAction");
            // Static object.Equals compares by value, so only a string equal to BuildSpec passes;
            // any other value, null included, sets the flag.
            if (!Equals(ruleAction, "BuildSpec"))
            {
                cannotRun = true;
            }

            // Only runs when the target is an editor view spec
            dynamic target = context.GetObject("Target");
            // The && short-circuits, so target.GetType() is evaluated only while the flag is still
            // false.
            if ((false == cannotRun) && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))
            {
                cannotRun = true;
            }
            return (cannotRun == false);
        }

        public override void DoWork(ICommContext context)
        {
            dynamic target = context.GetObject("Target");

            // Every label, temporary value and view placement below goes through this aid.
            IGuiSetupAid aid = target.GetGuiAid();


            dynamic currentRoot = context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
            currentRoot.GetRoom();

            // Only an advanced post-processing comm gets this editor
            dynamic frontCopy = aid.GetFrontCopy(context);
            if (!CommFactory.IsOfType(frontCopy.GetType(), "AdvPostProcessingComm"))
            {
                return;
            }

			// AddLabel pairs a data path with its display text; the three slice counts at 61 to 63
			// share one text because each sits on its own tab.
			aid.AddLabel("UseAdvancePostProcessing", "Customize result plots");

            aid.AddLabel("CloudON", "Temperature clouds");
            aid.AddLabel("AnimationON", "Animations");
            aid.AddLabel("VelocityContourON", "Customize air velocity slices");

            aid.AddLabel("NumberOfTempContour", "Number of slices");
            aid.AddLabel("NumberOfPressureContour", "Number of slices");
            aid.AddLabel("NumberOfAirVelocityContour", "Number of slices");

            aid.AddLabel("TemperatureAutoScale", "Scale automatically");
            aid.AddLabel("MinTemperature", "Minimum");
            aid.AddLabel("MaxTemperature", "Maximum");

            aid.AddLabel("ReferencePressure", "Relative to");
            aid.AddLabel("PressureAutoScale", "Scale automatically");
            aid.AddLabel("MinPressure", "Minimum");
            aid.AddLabel("MaxPressure", "Maximum");

            aid.AddLabel("AirVelocityAutoScale", "Scale automatically");
            aid.AddLabel("MinVelocity", "Minimum");
            aid.AddLabel("MaxVelocity", "Maximum");

            aid.AddLabel("Pathlines", "Number of pathlines");

			// Preferred units are read once and reused for the DoubleComm values and for the slice
			// table header.
			string lengthUnits = context.CurrentMainApplication.GetPreferredUnitsForQuantity("Length", context);
            string temperatureUnits = context.CurrentMainApplication.GetPreferredUnitsForQuantity("Temperature", context);
            string pressureUnits = context.CurrentMainApplication.GetPreferredUnitsForQuantity("Pressure", context);
            string velocityUnits = context.CurrentMainApplication.GetPreferredUnitsForQuantity("Velocity", context);

            // RangeMax also sets how many numbered slots the loop at 117 creates and how many rows
            // the temperature table gets, so changing it moves both.
            IntegerComm tempNumberOfTempContour = new IntegerComm() { Name = "tempNumberOfTempContour", RangeMax = 10, RangeMin = 1 };
            aid.AddToTemp(tempNumberOfTempContour, context);
            // Autoscale starts on, with minimum and maximum both 0.0.
            BoolComm tempTempAutoScale = new BoolComm(true) { Name = "TemperatureAutoScale" };
            aid.AddToTemp(tempTempAutoScale, context);
            DoubleComm tempMinTemp = new DoubleComm() { Name = "MinTemperature", Quantity = "Temperature", PreferredUnits = temperatureUnits, Value = 0.0 };
            aid.AddToTemp(tempMinTemp, context);
            DoubleComm tempMaxTemp = new DoubleComm() { Name = "MaxTemperature", Quantity = "Temperature", PreferredUnits = temperatureUnits, Value = 0.0 };
            aid.AddToTemp(tempMaxTemp, context);
            DoubleComm tempMinPress = new DoubleComm() { Name = "MinPressure", Quantity = "Pressure", PreferredUnits = pressureUnits, Value = 0.0 };
            aid.AddToTemp(tempMinPress, context);
            DoubleComm tempMaxPress = new DoubleComm() { Name = "MaxPressure", Quantity = "Pressure", PreferredUnits = pressureUnits, Value = 0.0 };
            aid.AddToTemp(tempMaxPress, context);
            BoolComm tempPressAutoScale = new BoolComm(true) { Name = "PressureAutoScale" };
            aid.AddToTemp(tempPressAutoScale, context);

            // The default Medium is one of the three choices offered at 231.
            StringComm tempPathlines = new StringComm() { Name = "Pathlines", Value = "Medium" };
            aid.AddToTemp(tempPathlines, context);

            // Average Room is a choice value, not a label; the choice view at 371 shows it as Room
            // average.
            StringComm tempRefPressure = new StringComm() { Name = "ReferencePressure", Value = "Average Room" };
            aid.AddToTemp(tempRefPressure, context);

            // Two boolean flags named RefreshAll and Individual Value Changed are added to the
            // temporary values, each starting false.
            List<string> valueChangedNames = new List<string>();
            valueChangedNames.Add("RefreshAll");
            valueChangedNames.Add("Individual Value Changed");


            foreach (string s in valueChangedNames)
            {
                BoolComm tempBool = new BoolComm(false) { Name = s };
                aid.AddToTemp(tempBool, context);
            }

            // With RangeMax 10 this runs for i from 0 to 9, creating AxisT_0 to AxisT_9 and the
            // matching ValueT_ and visibleT_ entries that the temperature table rows point at.
            for (int i = 0; i < tempNumberOfTempContour.RangeMax; i++)
            {
                string num = i.ToString();
                // Each slice axis starts at X and accepts only the comma-separated list X, Y and
                // Z.
                StringComm tempAxisT = new StringComm() { Name = "AxisT_" + num, Value = "X", AcceptableValuesAsString = "X,Y,Z" };
                aid.AddToTemp(tempAxisT, context);
                // On each pass a choice view named BlockShape is built from the same X,Y,Z list,
                // registered for the path BlockShape and added to the temporary values.
                ChoiceViewSpec blockshapeEqualViewSpec = new ChoiceViewSpec() { Name = "BlockShape", Choices = tempAxisT.AcceptableValuesAsString, ChoiceLabels = tempAxisT.AcceptableValuesAsString };
                aid.UpdateViewSpecForPath("BlockShape", blockshapeEqualViewSpec, context);
                aid.AddToTemp(blockshapeEqualViewSpec, context);

                // The position is a length in the user's preferred length units; no initial value
                // is set.
                DoubleComm tempValueT = new DoubleComm() { Name = "ValueT_" + num, Quantity = "Length", PreferredUnits = lengthUnits };
                aid.AddToTemp(tempValueT, context);
                // New slices start hidden in the model.
                BoolComm tempVisibleT = new BoolComm(false) { Name = "visibleT_" + num };
                aid.AddToTemp(tempVisibleT, context);
            }

            IntegerComm tempNumberOfPressureContour = new IntegerComm() { Name = "tempNumberOfPressureContour", RangeMax = 10, RangeMin = 1 };
            aid.AddToTemp(tempNumberOfPressureContour, context);
            // This is assigned only inside the pressure loop, so reading RangeMax at 333 depends
            // on that loop running at least once, which RangeMax 10 at 132 ensures.
            IntegerComm tempNumberOfAirVelocityContour = null;
            for (int i = 0; i < tempNumberOfPressureContour.RangeMax; i++)
            {
                string num = i.ToString();
                StringComm tempAxisP = new StringComm() { Name = "AxisP_" + num, AcceptableValuesAsString = "X,Y,Z", Value = "X" };
                aid.AddToTemp(tempAxisP, context);
                ChoiceViewSpec blockshapeEqualViewSpec = new ChoiceViewSpec() { Name = "BlockShape", Choices = "X,Y,Z", ChoiceLabels = "X,Y,Z" };
                aid.UpdateViewSpecForPath("BlockShape", blockshapeEqualViewSpec, context);
                aid.AddToTemp(blockshapeEqualViewSpec, context);

                DoubleComm tempValueP = new DoubleComm() { Name = "ValueP_" + num, Quantity = "Length", PreferredUnits = lengthUnits };
                aid.AddToTemp(tempValueP, context);
                BoolComm tempVisibleP = new BoolComm(false) { Name = "visibleP_" + num };
                aid.AddToTemp(tempVisibleP, context);

                // The velocity count, velocity scale values and velocity slots are created inside
                // the pressure loop body, so each of the ten passes creates the same names again;
                // after the loop the variable holds the comm from the last pass.
                tempNumberOfAirVelocityContour = new IntegerComm() { Name = "tempNumberOfAirVelocityContour", RangeMax = 10, RangeMin = 1 };
                aid.AddToTemp(tempNumberOfAirVelocityContour, context);
                BoolComm tempVelocityAutoScale = new BoolComm(true) { Name = "AirVelocityAutoScale" };
                aid.AddToTemp(tempVelocityAutoScale, context);
                DoubleComm tempMinVelocity = new DoubleComm() { Name = "MinVelocity", Quantity = "Velocity", PreferredUnits = velocityUnits, Value = 0.0 };
                aid.AddToTemp(tempMinVelocity, context);
                DoubleComm tempMaxVelocity = new DoubleComm() { Name = "MaxVelocity", Quantity = "Velocity", PreferredUnits = velocityUnits, Value = 0.0 };
                aid.AddToTemp(tempMaxVelocity, context);

                // j runs from 0 to 9, giving AxisV_0 to AxisV_9 with their ValueV_ and visibleV_
                // partners, the names the air velocity table rows use.
                for (int j = 0; j < tempNumberOfAirVelocityContour.RangeMax; j++)
                {
                    string velocityNum = j.ToString();
                    StringComm tempAxis = new StringComm() { Name = "AxisV_" + velocityNum, AcceptableValuesAsString = "X,Y,Z", Value = "X" };
                    aid.AddToTemp(tempAxis, context);
                    ChoiceViewSpec velocityBlockshapeViewSpec = new ChoiceViewSpec() { Name = "BlockShape", Choices = tempAxis.AcceptableValuesAsString, ChoiceLabels = tempAxis.AcceptableValuesAsString };
                    aid.UpdateViewSpecForPath("BlockShape", velocityBlockshapeViewSpec, context);
                    aid.AddToTemp(velocityBlockshapeViewSpec, context);

                    DoubleComm tempValueV = new DoubleComm() { Name = "ValueV_" + velocityNum, Quantity = "Length", PreferredUnits = lengthUnits };
                    aid.AddToTemp(tempValueV, context);
                    BoolComm tempVisibleV = new BoolComm(false) { Name = "visibleV_" + velocityNum };
                    aid.AddToTemp(tempVisibleV, context);
                }
            }

            // First of five editor groups; they are added to the target in this order: General,
            // Temperature, Pressure, Air velocity, Color scales.
            var groupGeneral = new EditorGroupViewSpec
            {
                Name = "General",
                Label = "General",
                ScrollType = ScrollTypes.Both
            };

            // Each group is added to the target before UpdateContainerViewSpec is called on it,
            // and the later groups follow the same order.
            target.Add(groupGeneral);
            aid.UpdateContainerViewSpec(groupGeneral, context);

            var vThermalPropertiesLayout = new VerticalLayoutViewSpec
            {
                Name = "ThermalPropertiesLayout",
                Dock = AlignmentTypes.DockFill
            };

            groupGeneral.Add(vThermalPropertiesLayout);

            // With an empty label and no border, this line shows only the field placed into it at
            // 200.
            var useAdvancedGroup = new LineGroupViewSpec
            {
                Name = "UseAdvancePostProcessingGr",
                Label = "",
                ShowBorder = false
            };
            vThermalPropertiesLayout.Add(useAdvancedGroup);
            aid.UpdateContainerViewSpec(useAdvancedGroup, context);
            // The aid is asked for the view of the UseAdvancePostProcessing path, with this line
            // group passed as the container.
            aid.GetViewSpecForPath("UseAdvancePostProcessing", useAdvancedGroup, true, context);

            // The note explains which plots are produced when customization is left off.
            var standardPlotsExplainerViewSpec = new NoteViewSpec
            {
                Name = "StandardPlotsNote",
                Kind = "Info",
                Heading = "Standard plots unless customized",
                Label = "Left off, the results get three temperature slices across the room each way, two through its height, and pressure slices in any plenums. Turned on, you set the slices on the tabs that appear, and can add temperature clouds and animations."
            };

            vThermalPropertiesLayout.Add(standardPlotsExplainerViewSpec);

            // The cloud and animation fields share one bordered line captioned Also plot.
            var tempCloud = new LineGroupViewSpec
            {
                Name = "TempCloud",
                Label = "Also plot",
                ShowBorder = true
            };

            vThermalPropertiesLayout.Add(tempCloud);
            aid.UpdateContainerViewSpec(tempCloud, context);
            aid.GetViewSpecForPath("CloudON", tempCloud, true, context);
            aid.GetViewSpecForPath("AnimationON", tempCloud, true, context);

            var contourPathlineGroup = new LineGroupViewSpec
            {
                Name = "contourPathlineGroup",
                Label = "Pathlines",
                ShowBorder = true
            };
            vThermalPropertiesLayout.Add(contourPathlineGroup);
            // Choices and ChoiceLabels are paired by position; here each value is the same as its
            // label.
            var pathlineViewSpec = new ChoiceViewSpec { Name = "Pathlines", Choices = "Low,Medium,High", ChoiceLabels = "Low,Medium,High" };
            aid.UpdateViewSpecForPath("Pathlines", pathlineViewSpec, context);
            contourPathlineGroup.Add(pathlineViewSpec);

            // Shared by the three slice editors
            string axisHelperText = "Each slice is a plane across the room. X and Z run along the floor and Y is up, each measured from the room's origin.";
            // Four header entries give each table four columns: the row number first, then the
            // three slot paths that addSliceTable passes per row.
            var sliceHeader = new List<string> { "Slice", "Axis", "Position (" + lengthUnits + ")", "Show in model" };

            var groupTemp = new EditorGroupViewSpec
            {
                Name = "Temperature Contour",
                Label = "Temperature",
                ScrollType = ScrollTypes.Both
            };

            target.Add(groupTemp);
            aid.UpdateContainerViewSpec(groupTemp, context);

            // IgnoreLabels is set on each slice tab's vertical layout.
            var vtemp = new VerticalLayoutViewSpec
            {
                Name = "TempratureVertLayout",
                IgnoreLabels = true
            };
            groupTemp.Add(vtemp);

            var tempSliceHelpViewSpec = new NoteViewSpec
            {
                Name = "TempSliceNote",
                Kind = "Info",
                Heading = "Placing a slice",
                Label = axisHelperText
            };
            vtemp.Add(tempSliceHelpViewSpec);

            // With suffix T and 10 rows, the table rows bind to AxisT_0 through AxisT_9 and their
            // ValueT_ and visibleT_ partners, the names created at 117.
            addSliceTable(aid, context, vtemp, "TempContourQty", "NumberOfTempContour", "AxisTableTemp", "T",
                          tempNumberOfTempContour.RangeMax, sliceHeader);

            var groupPressure = new EditorGroupViewSpec
            {
                Name = "Pressure Contour",
                Label = "Pressure",
                ScrollType = ScrollTypes.Both
            };

            target.Add(groupPressure);
            aid.UpdateContainerViewSpec(groupPressure, context);

            var vpres = new VerticalLayoutViewSpec
            {
                Name = "PressureVertLayout",
                IgnoreLabels = true
            };
            groupPressure.Add(vpres);

            var pressureSliceHelpViewSpec = new NoteViewSpec
            {
                Name = "PressureSliceNote",
                Kind = "Info",
                Heading = "Placing a slice",
                Label = axisHelperText
            };
            vpres.Add(pressureSliceHelpViewSpec);

            // Suffix P binds the rows to the AxisP_, ValueP_ and visibleP_ names created in the
            // loop at 135.
            addSliceTable(aid, context, vpres, "PressureContourQty", "NumberOfPressureContour", "AxisTablePressure", "P",
                          tempNumberOfPressureContour.RangeMax, sliceHeader);

            var groupVelocity = new EditorGroupViewSpec
            {
                Name = "Air Velocity Contour",
                Label = "Air velocity",
                ScrollType = ScrollTypes.Both
            };

            target.Add(groupVelocity);
            aid.UpdateContainerViewSpec(groupVelocity, context);

            var vvelocity = new VerticalLayoutViewSpec
            {
                Name = "VelocityVertLayout",
                IgnoreLabels = true
            };
            groupVelocity.Add(vvelocity);

            var velocityDef = new LineGroupViewSpec
            {
                Name = "VelContour",
                Label = "",
                ShowBorder = false
            };
            vvelocity.Add(velocityDef);
            aid.UpdateContainerViewSpec(velocityDef, context);
            aid.GetViewSpecForPath("VelocityContourON", velocityDef, true, context);

			// The velocity note puts a sentence about the standard slices in front of the shared
			// axis text.
			var velocitySliceHelpViewSpec = new NoteViewSpec
			{
				Name = "VelocitySliceNote",
				Kind = "Info",
				Heading = "Standard slices unless customized",
				Label = "Left off, the results get three air velocity slices across the room each way and two through its height. " + axisHelperText
			};
			vvelocity.Add(velocitySliceHelpViewSpec);

            // The row count comes from the velocity count comm left by the last pressure-loop
            // pass.
            addSliceTable(aid, context, vvelocity, "AirVelocityContourQty", "NumberOfAirVelocityContour", "AxisTableAirVelocity", "V",
                          tempNumberOfAirVelocityContour.RangeMax, sliceHeader);

            // The last group gathers the autoscale, minimum and maximum fields for each of the
            // three quantities.
            var group = new EditorGroupViewSpec
            {
                Name = "Contour Plots and Pathlines",
                Label = "Color scales",
                ScrollType = ScrollTypes.Both
            };

            target.Add(group);
            aid.UpdateContainerViewSpec(group, context);

            var vcontour = new VerticalLayoutViewSpec
            {
                Name = "contourLayout",
                IgnoreLabels = true
            };
            group.Add(vcontour);

            var contourTempGroup = new LineGroupViewSpec
            {
                Name = "contourTempGroup",
                Label = "Temperature",
                ShowBorder = true
            };
            vcontour.Add(contourTempGroup);
            // Temperature autoscale, minimum and maximum are placed into one bordered line.
            aid.GetViewSpecForPath("TemperatureAutoScale", contourTempGroup, true, context);
            aid.GetViewSpecForPath("MinTemperature", contourTempGroup, true, context);
            aid.GetViewSpecForPath("MaxTemperature", contourTempGroup, true, context);

            var contourPressureGroup = new LineGroupViewSpec
            {
                Name = "contourPressureGroup",
                Label = "Pressure",
                ShowBorder = true
            };
            vcontour.Add(contourPressureGroup);
            // The stored value Atmospheric is shown as Atmosphere and Average Room as Room
            // average; the choice view is added to the line ahead of the autoscale and limit
            // fields.
            var refPressureViewSpec = new ChoiceViewSpec { Name = "ReferencePressure", Choices = "Atmospheric,Average Room", ChoiceLabels = "Atmosphere,Room average" };
            aid.UpdateViewSpecForPath("ReferencePressure", refPressureViewSpec, context);
            contourPressureGroup.Add(refPressureViewSpec);
            aid.GetViewSpecForPath("PressureAutoScale", contourPressureGroup, true, context);
            aid.GetViewSpecForPath("MinPressure", contourPressureGroup, true, context);
            aid.GetViewSpecForPath("MaxPressure", contourPressureGroup, true, context);

            var contourAirVelocityGroup = new LineGroupViewSpec
            {
                Name = "contourAirVelocityGroup",
                Label = "Air velocity",
                ShowBorder = true
            };
            vcontour.Add(contourAirVelocityGroup);
            aid.GetViewSpecForPath("AirVelocityAutoScale", contourAirVelocityGroup, true, context);
            aid.GetViewSpecForPath("MinVelocity", contourAirVelocityGroup, true, context);
            aid.GetViewSpecForPath("MaxVelocity", contourAirVelocityGroup, true, context);

            // Add the analyzer at the end
            var analyzer = new EditorAnalyzerViewSpec();

            aid.InitializeAnalyzer(analyzer, target, context);

            // Turn off syncronization after all created, Note!! 
            // false as arg turns off synchronization, true or not included turns it on
            aid.KeepSynchronized(false, context);
        }

		// One slice editor: the slice count, then a table with a header and one row per slice
		// holding its axis, position and visibility in the model.
		private static void addSliceTable(IGuiSetupAid aid, ICommContext context, VerticalLayoutViewSpec layout,
			string qtyGroupName, string qtyPath, string tableName, string suffix, int rows,
			List<string> header)
		{
			// No caption and no border, so this line shows only the slice-count field placed into
			// it at 413.
			var qtyGroup = new LineGroupViewSpec
			{
				Name = qtyGroupName,
				Label = "",
				ShowBorder = false
			};
			layout.Add(qtyGroup);
			aid.UpdateContainerViewSpec(qtyGroup, context);
			aid.GetViewSpecForPath(qtyPath, qtyGroup, true, context);

			// The data path is the aid's GUID and the column count follows the header length;
			// width and height are set to -1. Cell units are off, and the position column's header
			// carries the length units instead.
			var tableViewSpec = new TableInputListViewSpec
			{
				Name = tableName,
				DataPath = aid.GUID,
				HasHeader = true,
				NumCols = header.Count,
				Height = -1,
				Width = -1,
				ShowCellUnits = false
			};
			aid.UpdateContainerViewSpec(tableViewSpec, context);

			// Header labels are added before any row, so they form the first line of the table.
			tableViewSpec.AddHeaderLabels(header);
			// The row label is i+1 and the cells are slot paths; for suffix P and i 2, row 3 binds
			// to AxisP_2, ValueP_2 and visibleP_2.
			for (int i = 0; i < rows; i++)
			{
				// Axis, position and visibility of the slice
				tableViewSpec.AddRowData((i + 1).ToString(), new List<string>
				{
					"Axis" + suffix + "_" + i.ToString(), "Value" + suffix + "_" + i.ToString(), "visible" + suffix + "_" + i.ToString()
				}, context);
			}
			// The table is added after the count line, so the count sits above the rows in the
			// layout.
			layout.Add(tableViewSpec);
		}
    }
}
