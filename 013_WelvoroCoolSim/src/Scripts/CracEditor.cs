/*
 * Builds the property editor for a CRAC object. CanRun lets the script run only for the
 * spec-building rule action on an editor target. DoWork reads a front copy of the object through
 * the target's GUI aid and stops unless that copy is a Crac. It then registers display labels and
 * scratch values with the aid and builds the General, Geometry, Thermal, Performance and Advanced
 * groups, each a tree of layouts whose fields are bound by path name. Path names are the shared
 * key: a label, a temp value, a view spec and a table row all meet on the same string, so renaming
 * one means renaming it in every place it appears.
 */
using System;
using System.Collections.Generic;

using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
    /// <summary>
    /// The attribute carries the script name CracEditor; the class overrides the two entry points
    /// of CompiledScriptEntry, CanRun and DoWork.
    /// </summary>
    [CompiledScript("CracEditor")]
    public class CracEditor : CompiledScriptEntry
    {
        /// <summary>
        /// Returns true only when the context's RuleAction item equals "BuildSpec" and the Target
        /// object's type is EditorViewSpec. The local ret collects a reason to refuse and is
        /// negated at the end, so it reads as "should not run". For example, a RuleAction of
        /// "Apply" sets ret at once, and the result is false whatever the target is.
        /// </summary>
        public override bool CanRun(ICommContext context)
        {
            bool ret = false;
            dynamic dataCollection = context.GetDataItem("RuleAction");
            // The static object Equals compares the dynamic item with the string, so a missing
            // (null) or non-string item counts as not equal and leads to a refusal.
            if (!Equals(dataCollection, "BuildSpec"))
            {
                ret = true;
            }

            // The target is fetched even when ret is already true, but its type only changes the
            // result when the action matched.
            dynamic target = context.GetObject("Target");

            // IsOfType is given the target's runtime type and a type name; only an EditorViewSpec
            // target lets the check pass.
            if (!ret && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))
            {
                ret = true;
            }

            return !ret;
        }

        /// <summary>
        /// Builds the whole CRAC editor on the Target view spec. The order matters throughout:
        /// labels and temp values are registered first, because later view specs and table rows
        /// refer to them by path name. Containers are added to their parent before their children
        /// are placed. The Target must expose GetGuiAid, and the current package must hold a "CRAC
        /// Parameter Variation" item, because both are read without a check.
        /// </summary>
        public override void DoWork(ICommContext context)
        {
            // The current application is held dynamically; it is used later for the package lookup
            // and the Preferences item.
            dynamic aid = context.CurrentApplication;

            dynamic target = context.GetObject("Target");
            // All labels, temps and view-spec registrations below go through this aid, which is
            // bound to the target being built.
            IGuiSetupAid guiAid = target.GetGuiAid();

            // The method works on a front copy obtained through the aid. Its type decides whether
            // anything is built. Its Performance point count and its attached sensor list later
            // shape the defaults and the available choices.
            dynamic front = guiAid.GetFrontCopy(context);

            // A front copy that is not a Crac ends the method before any label, temp or view spec
            // is added, which leaves the target untouched.
            if (!CommFactory.IsOfType(front.GetType(), "Crac"))
            {
                return;
            }

            // Running modes are read once here. adminMode alone shows the Move Flow button.
            // adminMode, debug and the Beta Mode preference together decide whether the repair
            // button is shown.
            var adminMode = context.CurrentApplication.IsRunningInAdminMode(context);
            var debug = context.CurrentApplication.IsRunningInDebugMode(context);
            var isBeta = context.CurrentApplication.IsRunningInBetaMode(context);

            // Maps each path name to its on-screen label. Several paths share the same text: "End
            // Point Y", "Turning Vane Height" and "Plug Fan Height" all show as Height. Only the
            // group each one sits in tells them apart on screen.
            guiAid.AddLabel("Flow", "Flow Direction");
            guiAid.AddLabel("MakerName", "Manufacturer");
            guiAid.AddLabel("ModelName", "Model");
            guiAid.AddLabel("Start Point X", "Start (X)");
            guiAid.AddLabel("Start Point Z", "Start (Z)");
            guiAid.AddLabel("Start Point Y", "Start (Y)");
            guiAid.AddLabel("End Point X", "Dimension (X)");
            guiAid.AddLabel("End Point Z", "Dimension (Z)");
            guiAid.AddLabel("End Point Y", "Height");
            guiAid.AddLabel("Turning Vane Height", "Height");
            guiAid.AddLabel("Turning Vane Height New", "Height New");
            guiAid.AddLabel("Remove Plenum Extension", "Plenum Extension");
            guiAid.AddLabel("Plenum Extension Height", "Plenum Height");
            guiAid.AddLabel("Supply Temperature", "Supply Temperature");
            guiAid.AddLabel("Temperature Drop", "Temperature Drop");
            guiAid.AddLabel("Thermostat Temperature", "Thermostat Temperature");
            guiAid.AddLabel("Air Flow Specification", "Air Flow Specification Method");
            guiAid.AddLabel("NumberOfFanCurveDataPoints", "Number of Data Points[Max 10]");
            guiAid.AddLabel("Standard", "Standard");
            guiAid.AddLabel("Turning Vane", "Turning Vane");
            guiAid.AddLabel("Plug Fan", "Plug Fan");
            guiAid.AddLabel("Plug Fan Diameter", "Diameter");
            guiAid.AddLabel("Plug Fan Height", "Height");
            guiAid.AddLabel("Return Position", "Return");
            guiAid.AddLabel("Supply Position", "Supply");
            guiAid.AddLabel("Flow Rate", "Air Flow Rate");
            guiAid.AddLabel("Cooling Capacity", "Cooling Capacity");
            guiAid.AddLabel("Local Coil Off", "CRAC Off");
            guiAid.AddLabel("Local Coil On", "CRAC On");
            guiAid.AddLabel("Local Fan On", "Fan Only");
            guiAid.AddLabel("Cooling Method Choice", "Cooling Method");
            guiAid.AddLabel("NumberOfSupplies", "Number of Supplies");
            guiAid.AddLabel("NumberOfReturns", "Number of Returns");
            guiAid.AddLabel("NumberOfPerformanceDataPoints", "Number of Data Points [Max 10]");
            guiAid.AddLabel("ReferenceId", "Library Reference");
            guiAid.AddLabel("Cooling Capacity Copy", "Cooling Capacity");
            guiAid.AddLabel("Color", "Color");
            guiAid.AddLabel("Reversed Flow", "Reversed Flow");
            guiAid.AddLabel("FlowShortString", "Flow Short");
            guiAid.AddLabel("FrontFrontShortString", "Front Flow Short");
            guiAid.AddLabel("Flow Directions Locked", "Flow Directions Are Locked");
            guiAid.AddLabel("Supply Normal", "Supply Normal");
            guiAid.AddLabel("Return Normal", "Return Normal");
            guiAid.AddLabel("Supply Direction Short", "Flow");
            guiAid.AddLabel("Return Direction Short", "Front Flow");
            guiAid.AddLabel("Fill Returns", "Fill Returns");
            guiAid.AddLabel("Fill Supplies", "Fill Supplies");
            guiAid.AddLabel("Autodistribute Spacing", "Automatic Spacing");

            // Scratch string values behind the two choice editors. "Air Flow Specification" is
            // given the value Constant later, once its choice spec has been registered.
            guiAid.AddToTemp(new StringComm() { Name = "Air Flow Specification" }, context);
            guiAid.AddToTemp(new StringComm() { Name = "Cooling Method Choice" }, context);

            // The four flow-short fields start as empty strings and appear in the Flow Short
            // String box of the Advanced group.
            guiAid.AddToTemp(new StringComm() { Name = "Supply Normal", Value = ""}, context);
            guiAid.AddToTemp(new StringComm() { Name = "Return Normal", Value = "" }, context);
            guiAid.AddToTemp(new StringComm() { Name = "Supply Direction Short", Value = "" }, context);
            guiAid.AddToTemp(new StringComm() { Name = "Return Direction Short", Value = "" }, context);

            // Flag names, each registered below as a BoolComm temp that starts false. Only a few
            // of them have labels above: Turning Vane, Remove Plenum Extension and the three local
            // coil and fan states. The rest carry no display text.
            var list = new string[]{
                "Turning Vane",
                "Remove Plenum Extension",
                "Local Fan On",
                "Local Coil On",
                "Local Coil Off",
                "Swap Flows",
                "RebuildBoundaries",
                "DoRepair",
                "DoFullRepair",
                "AutoDistributeSupplyBoundaries",
                "AutoDistributeReturnBoundaries",
                "ChangeDefaults",
                "RefreshAll",
                "PlaceOnFloor",
                "SkipNextApply",
                "RedoFlowDir",
                "SwapFlowBtn",
                "SwapAlignBtn",
                "MoveFlowBtn",
                "RefreshGraphics"
            };

            foreach (var s in list)
            {
                guiAid.AddToTemp(new BoolComm() { Value = false, Name = s }, context);
            }

            // Preferred units come from the main application, one per quantity. They are stamped
            // on each numeric temp below so that values display in those units.
            var currentLengthUnits = context.CurrentMainApplication.GetPreferredUnitsForQuantity("Length", context);
            var currentTemperatureUnits = context.CurrentMainApplication.GetPreferredUnitsForQuantity("Temperature", context);
            var currentPowerUnits = context.CurrentMainApplication.GetPreferredUnitsForQuantity("Power", context);

            // Length temps for the geometry: start point, end point, turning vane, plug fan and
            // plenum extension. Each starts with the preferred length units.
            list = new string[]{
                "End Point X",
                "End Point Z",
                "End Point Y",
                "Start Point X",
                "Start Point Z",
                "Start Point Y",
                "Turning Vane Height",
                "Turning Vane Height New",
                "Plug Fan Diameter",
                "Plug Fan Height",
                "Plenum Extension Height"
            };

            foreach (var s in list)
            {
                guiAid.AddToTemp(new DoubleComm() { Name = s, Quantity = "Length", PreferredUnits = currentLengthUnits }, context);
            }
            // The start and end points show in the units kept on the position and size they stand
            // for (the apply keeps them there).
            foreach (var axis in new[] { "X", "Y", "Z" })
            {
                // This must run after the loop above, because it looks up the Start and End Point
                // temps that loop just added. The units assigned here replace the preferred length
                // units those temps were created with a moment earlier.
                EditorAid.Temp(guiAid, "Start Point " + axis, context).PreferredUnits = EditorAid.Data(guiAid, "Transform.Translation." + axis, context).PreferredUnits;
                EditorAid.Temp(guiAid, "End Point " + axis, context).PreferredUnits = EditorAid.Data(guiAid, "Size." + axis, context).PreferredUnits;
            }

            // Two thermostat position flags, bound later by name to the Return and Supply radio
            // buttons in the Thermal group.
            var bList = new string[] { "Return Position", "Supply Position" };

            foreach (var s in bList)
            {
                guiAid.AddToTemp(new BoolComm() { Name = s }, context);
            }

            // The cooling capacity copy pairs the CoolingCapacity quantity with the preferred
            // Power units.
            guiAid.AddToTemp(new DoubleComm() { Name = "Cooling Capacity Copy", Quantity = "CoolingCapacity", PreferredUnits = currentPowerUnits }, context);

            // Count of supply openings, allowed from 1 to 7; no starting Value is set here.
            IntegerComm numSupplies = new IntegerComm() { Name = "NumberOfSupplies", RangeMax = 7, RangeMin = 1 };

            guiAid.AddToTemp(numSupplies, context);

            // Unlabelled counter temp with a range of 0 to 100, starting at 0.
            guiAid.AddToTemp(new IntegerComm() { Name = "MoveCycleNumber", RangeMax = 100, RangeMin = 0, Value = 0 }, context);

            // Slots are made for the maximum count, not the current one, so every index has fields
            // whatever NumberOfSupplies holds. RangeMax 7 gives indexes 0 to 6 with four length
            // fields each, 28 in all, from SupplyDimX_0 to SupplyOffsetZ_6.
            for (int i = 0; i < numSupplies.RangeMax; ++i)
            {
                var sI = i.ToString();

                guiAid.AddToTemp(new DoubleComm() { Name = "SupplyDimX_" + sI,  Quantity = "Length", PreferredUnits = currentLengthUnits }, context);
                guiAid.AddToTemp(new DoubleComm() { Name = "SupplyDimZ_" + sI,  Quantity = "Length", PreferredUnits = currentLengthUnits }, context);
                guiAid.AddToTemp(new DoubleComm() { Name = "SupplyOffsetX_" + sI,  Quantity = "Length", PreferredUnits = currentLengthUnits }, context);
                guiAid.AddToTemp(new DoubleComm() { Name = "SupplyOffsetZ_" + sI,  Quantity = "Length", PreferredUnits = currentLengthUnits }, context);
            }

            // Count of return openings, allowed from 1 to 5.
            IntegerComm numReturns = new IntegerComm() { Name = "NumberOfReturns", RangeMax = 5, RangeMin = 1 };

            guiAid.AddToTemp(numReturns, context);

            // Same slot scheme as the supplies: RangeMax 5 gives 20 length fields, from
            // ReturnDimX_0 to ReturnOffsetZ_4.
            for (int i = 0; i < numReturns.RangeMax; ++i)
            {
                var sI = i.ToString();

                guiAid.AddToTemp(new DoubleComm() { Name = "ReturnDimX_" + sI,  Quantity = "Length", PreferredUnits = currentLengthUnits }, context);
                guiAid.AddToTemp(new DoubleComm() { Name = "ReturnDimZ_" + sI,  Quantity = "Length", PreferredUnits = currentLengthUnits }, context);
                guiAid.AddToTemp(new DoubleComm() { Name = "ReturnOffsetX_" + sI,  Quantity = "Length", PreferredUnits = currentLengthUnits }, context);
                guiAid.AddToTemp(new DoubleComm() { Name = "ReturnOffsetZ_" + sI,  Quantity = "Length", PreferredUnits = currentLengthUnits }, context);
            }

            // The performance point count starts at the front copy's current number of points and
            // is kept between 2 and 10.
            IntegerComm numPerfDataPoints = new IntegerComm() { Name = "NumberOfPerformanceDataPoints", RangeMax = 10, RangeMin = 2,  Value = front.Performance.GetNumDataPoints()};

            guiAid.AddToTemp(numPerfDataPoints, context);

            // Ten pairs are made, at indexes 0 to 9, each holding a return temperature and a power
            // value. The performance table further down lists every one of these pairs.
            for (int i = 0; i < numPerfDataPoints.RangeMax; ++i)
            {
                var sI = i.ToString();
                guiAid.AddToTemp(new DoubleComm() { Name = "PerformanceReturnTemperature_" + sI, Quantity = "Temperature", PreferredUnits = currentTemperatureUnits }, context);
                guiAid.AddToTemp(new DoubleComm() { Name = "PerformanceData_" + sI, Quantity = "Power", PreferredUnits = currentPowerUnits }, context);
            }

            // General tab: flow direction, a row for flow buttons, maker, model, the cooling
            // capacity copy and color.
            EditorGroupViewSpec generalGroup = new EditorGroupViewSpec();
            generalGroup.Name = "General";
            generalGroup.Label = "General";
            generalGroup.ScrollType = Welvoro.Comm.Specs.ScrollTypes.Vertical;
            target.Add(generalGroup);

            // Called after the group has been added to the target; the same add-then-update
            // pattern repeats for most containers below.
            guiAid.UpdateContainerViewSpec(generalGroup, context);

            VerticalLayoutViewSpec generalPropertiesVertLayout = new VerticalLayoutViewSpec();
            generalPropertiesVertLayout.Dock = Welvoro.Comm.Specs.AlignmentTypes.DockFill;
            generalPropertiesVertLayout.Name = "GeneralVertLayout";

            // Only the right side gets padding (15). The Thermal layout repeats the same values.
            generalPropertiesVertLayout.LeftPadding = 0;
            generalPropertiesVertLayout.RightPadding = 15;
            generalPropertiesVertLayout.TopPadding = 0;
            generalPropertiesVertLayout.BottomPadding = 0;

            generalGroup.Add(generalPropertiesVertLayout);

            // First line group of the tab; the flow choice, the button row and the maker, model
            // and capacity editors all go into it in that order.
            LineGroupViewSpec group = new LineGroupViewSpec();
            group.Name = "Group1";
            group.Label = "";
            group.Height = -1;
            group.ShowBorder = false;

            generalPropertiesVertLayout.Add(group);

            // Choices holds the stored values and ChoiceLabels the display text, matched by
            // position; for example, Frontflow is shown as Front Flow.
            ChoiceViewSpec flowChoice = new ChoiceViewSpec();
            flowChoice.Name = "Flow";
            flowChoice.Choices = "Downflow,Frontflow,Upflow";
            flowChoice.ChoiceLabels = "Down Flow,Front Flow,Up Flow";

            // Registering the spec under the Flow path joins it to the Flow label set above.
            guiAid.UpdateViewSpecForPath("Flow", flowChoice, context);
            group.Add(flowChoice);

            // Row for the flow buttons. Of the three flow buttons built next, only the Move Flow
            // button is placed in it.
            FlowLayoutViewSpec layoutFlow = new FlowLayoutViewSpec();
            layoutFlow.Name = "Swap Flows";

            group.Add(layoutFlow);

            ButtonViewSpec swapFlowsButton = new ButtonViewSpec();

            swapFlowsButton.Name = "Swap Flows Button";
            swapFlowsButton.Label = "Swap Flow";
            swapFlowsButton.Width = 100;
            swapFlowsButton.Enabled = false;

            guiAid.UpdateViewSpecForPath("Swap Flows Button", swapFlowsButton, context);

            ButtonViewSpec swapAlignmentButton = new ButtonViewSpec();

            swapAlignmentButton.Name = "Swap Alignment Button";
            swapAlignmentButton.Label = "Swap Alignment";
            swapAlignmentButton.Width = 100;
            swapAlignmentButton.Enabled = false;

            guiAid.UpdateViewSpecForPath("Swap Alignment Button", swapAlignmentButton, context);

            ButtonViewSpec moveFlowsButton = new ButtonViewSpec();

            moveFlowsButton.Name = "Move Flows Button";
            moveFlowsButton.Label = "Move Flow";
            moveFlowsButton.Width = 100;
            moveFlowsButton.Enabled = true;
            // Always enabled, but visible only in admin mode.
            moveFlowsButton.Visible = adminMode;

            guiAid.UpdateViewSpecForPath("Move Flows Button", moveFlowsButton, context);

            layoutFlow.Add(moveFlowsButton);

            LibraryReferenceViewSpec libraryReference = new LibraryReferenceViewSpec();
            libraryReference.Name = "ReferenceId";
            libraryReference.Height = 25;

            guiAid.UpdateViewSpecForPath("ReferenceId", libraryReference, context);

            var cachedLibraryReference = guiAid.GetCachedViewSpec("ReferenceId", context);

            // Asks the aid for the editor of each path with Group1 as the parent, so maker, model
            // and capacity copy follow the flow controls.
            guiAid.GetViewSpecForPath("MakerName", group, true, context);
            guiAid.GetViewSpecForPath("ModelName", group, true, context);

            guiAid.GetViewSpecForPath("Cooling Capacity Copy", group, true, context);

            // Separate borderless group so that color sits on its own line below Group1.
            LineGroupViewSpec colorGroup = new LineGroupViewSpec();
            colorGroup.Name = "ColorGroup";
            colorGroup.Label = "";
            colorGroup.ShowBorder = false;

            generalPropertiesVertLayout.Add(colorGroup);

            guiAid.GetViewSpecForPath("Color", colorGroup, true, context);

            // Geometry tab: the rotate button row, the start and end point lines, the supply and
            // return option boxes and the plenum extension box.
            EditorGroupViewSpec geometryGroup = new EditorGroupViewSpec();
            geometryGroup.Name = "Geometry";
            geometryGroup.Label = "Geometry";
            geometryGroup.ScrollType = Welvoro.Comm.Specs.ScrollTypes.Vertical;
            target.Add(geometryGroup);

            guiAid.UpdateContainerViewSpec(geometryGroup, context);

            VerticalLayoutViewSpec geometryVertLayout = new VerticalLayoutViewSpec();
            geometryVertLayout.Dock = Welvoro.Comm.Specs.AlignmentTypes.DockFill;
            geometryVertLayout.Name = "GeometryVertLayout";

            // The chained assignment sets bottom, top and left margin to 5; the right margin is
            // set separately to 20, and the right padding to 15.
            geometryVertLayout.BottomMargin = geometryVertLayout.TopMargin = geometryVertLayout.LeftMargin = 5;

            geometryVertLayout.TopPadding = geometryVertLayout.BottomPadding = geometryVertLayout.LeftPadding = 5;
            geometryVertLayout.RightPadding = 15;
            geometryVertLayout.RightMargin = 20;

            guiAid.UpdateContainerViewSpec(geometryVertLayout, context);

            geometryGroup.Add(geometryVertLayout);

            FlowLayoutViewSpec rotateFlow = new FlowLayoutViewSpec();
            rotateFlow.Name = "Rotate Buttons";

            geometryVertLayout.Add(rotateFlow);

            // Rotate is always placed in the row; the reverse-flow button beside it depends on the
            // running mode.
            ButtonViewSpec rotateButton = new ButtonViewSpec();
            rotateButton.Name = "Rotate Clockwise";
            rotateButton.Label = "Rotate";
            rotateButton.Width = 110;

            guiAid.UpdateViewSpecForPath("Rotate Clockwise", rotateButton, context);

            rotateFlow.Add(rotateButton);


            ButtonViewSpec flowReverseButton = new ButtonViewSpec();
            flowReverseButton.Name = "Swap Flow";
            flowReverseButton.Label = "Reverse Flow Direction";
            flowReverseButton.Width = 150;

            guiAid.UpdateViewSpecForPath("Swap Flow", flowReverseButton, context);

            // The reverse-flow button is registered in every mode but is only put into the row
            // when the application runs in beta mode.
            if (context.CurrentApplication.IsRunningInBetaMode(context))
            {
                rotateFlow.Add(flowReverseButton);
            }

            LineGroupViewSpec lineGroupStart = new LineGroupViewSpec();
            lineGroupStart.Name = "Group2";
            lineGroupStart.Label = "";
            lineGroupStart.ShowBorder = false;

            geometryVertLayout.Add(lineGroupStart);

            // Start points are listed in the order X, Z, Y, matching their labels; their units
            // were aligned earlier with those of the translation.
            guiAid.GetViewSpecForPath("Start Point X", lineGroupStart, true, context);
            guiAid.GetViewSpecForPath("Start Point Z", lineGroupStart, true, context);
            guiAid.GetViewSpecForPath("Start Point Y", lineGroupStart, true, context);

            LineGroupViewSpec endPointGroup = new LineGroupViewSpec();
            endPointGroup.Name = "EndPointGroup";
            endPointGroup.Label = "";
            endPointGroup.ShowBorder = false;

            geometryVertLayout.Add(endPointGroup);

            guiAid.UpdateContainerViewSpec(endPointGroup, context);

            guiAid.GetViewSpecForPath("End Point X", endPointGroup, true, context);
            guiAid.GetViewSpecForPath("End Point Z", endPointGroup, true, context);
            guiAid.GetViewSpecForPath("End Point Y", endPointGroup, true, context);

            // Bordered box holding the supply option radios, their sizes and the Modify Supply
            // button, in that order.
            LineGroupViewSpec supplyGroup = new LineGroupViewSpec();
            supplyGroup.Name = "SupplyInputs";
            supplyGroup.Width = 110;
            supplyGroup.Label = "Supply Inputs";
            supplyGroup.ShowBorder = true;

            geometryVertLayout.Add(supplyGroup);

            guiAid.UpdateContainerViewSpec(supplyGroup, context);

            // Flags behind the supply option radio buttons, each created without a Value.
            list = new string[] { "Standard", "Turning Vane", "Plug Fan", "Turning Vane New"};

            foreach (var s in list)
            {
                guiAid.AddToTemp(new BoolComm() { Name = s }, context);
            }

            RadioButtonViewSpec stdRadio = new RadioButtonViewSpec();
            stdRadio.Name = "Standard";
            stdRadio.Label = "Standard";

            // Standard is set true through EditorAid.Data before its radio is registered, which
            // makes it the starting option among Standard, Turning Vane and Plug Fan.
            EditorAid.Data(guiAid, "Standard", context).Value = true;

            supplyGroup.Add(stdRadio);

            guiAid.UpdateViewSpecForPath("Standard", stdRadio, context);

            RadioButtonViewSpec vaneRadio = new RadioButtonViewSpec();
            vaneRadio.Name = "Turning Vane";
            vaneRadio.Label = "Turning Vane";

            supplyGroup.Add(vaneRadio);

            guiAid.UpdateViewSpecForPath("Turning Vane", vaneRadio, context);

            // The default height is set before its editor is requested from the aid, and that
            // editor then sits just under the Turning Vane radio.
            EditorAid.Data(guiAid, "Turning Vane Height", context).Value = 0.4572;

            guiAid.GetViewSpecForPath("Turning Vane Height", supplyGroup, true, context);

            RadioButtonViewSpec plugFanRadio = new RadioButtonViewSpec();
            plugFanRadio.Name = "Plug Fan";
            plugFanRadio.Label = "Plug Fan";

            supplyGroup.Add(plugFanRadio);

            guiAid.UpdateViewSpecForPath("Plug Fan", plugFanRadio, context);           

            // Plug fan diameter and height both default to 0.25 before their editors are
            // requested, which places them under the Plug Fan radio.
            EditorAid.Data(guiAid, "Plug Fan Diameter", context).Value = 0.25;
            EditorAid.Data(guiAid, "Plug Fan Height", context).Value = 0.25;

            guiAid.GetViewSpecForPath("Plug Fan Diameter", supplyGroup, true, context);
            guiAid.GetViewSpecForPath("Plug Fan Height", supplyGroup, true, context);

            #region Modified Supply
            //Modified Supply button
            ButtonViewSpec modifySupplyButton = new ButtonViewSpec();
            // Added last in the supply box, after the plug fan fields.
            modifySupplyButton.Name = "ModifiedSupplyButton";
            modifySupplyButton.Label = "Modify Supply";
            modifySupplyButton.Width = 120;
            modifySupplyButton.Enabled = true;
            supplyGroup.Add(modifySupplyButton);
            guiAid.UpdateViewSpecForPath("ModifiedSupplyButton", modifySupplyButton, context);
            #endregion

            // The return box holds a horizontal layout, which in turn holds the Modify Return
            // button. HorizontalLayoutViewSpec is assignable to GridLayoutViewSpec, so grid
            // settings such as NumCols apply to it, as they do later for the thermostat row.
            LineGroupViewSpec returnGroup = new LineGroupViewSpec();            
            GridLayoutViewSpec returnButtonLayout = new HorizontalLayoutViewSpec();
            returnGroup.Add(returnButtonLayout);
            returnGroup.Name = "SupplyReturnInputs";
            returnGroup.Width = 110;
            returnGroup.Label = "Return Inputs";
            returnGroup.ShowBorder = true;
            returnGroup.ShowBorder = true;
            geometryVertLayout.Add(returnGroup);
            guiAid.UpdateContainerViewSpec(returnGroup, context);

            #region Modified Return
            //Modified Return button
            ButtonViewSpec modifyReturnButton = new ButtonViewSpec();
            modifyReturnButton.Name = "ModifiedReturnButton";
            modifyReturnButton.Label = "Modify Return";
            modifyReturnButton.Width = 120;
            modifyReturnButton.Enabled = true;
            returnButtonLayout.Add(modifyReturnButton);
            guiAid.UpdateViewSpecForPath("ModifiedReturnButton", modifyReturnButton, context);
            #endregion

            #region Swap Turning Vane Flow
            ButtonViewSpec swapTurningVaneFlowButton = new ButtonViewSpec();
            swapTurningVaneFlowButton.Name = "Swap Turning Vane Flow Button";
            swapTurningVaneFlowButton.Label = "Swap Out Flow Direction";
            swapTurningVaneFlowButton.Width = 120;
            swapTurningVaneFlowButton.Enabled = false;
            guiAid.UpdateViewSpecForPath("Swap Turning Vane Flow Button", swapTurningVaneFlowButton, context);
            #endregion

            // Bordered box for the plenum extension flag and its height.
            LineGroupViewSpec removePlenumExtGroup = new LineGroupViewSpec();
            removePlenumExtGroup.Name = "RemovePlenumExtensionGroup";
            removePlenumExtGroup.Label = "";
            removePlenumExtGroup.ShowBorder = true;

            geometryVertLayout.Add(removePlenumExtGroup);

            guiAid.UpdateContainerViewSpec(removePlenumExtGroup, context);            
            
            guiAid.GetViewSpecForPath("Remove Plenum Extension", removePlenumExtGroup, true, context);
            guiAid.GetViewSpecForPath("Plenum Extension Height", removePlenumExtGroup, true, context);

            // Thermal tab: the air flow method and its edit buttons, flow rate, cooling method,
            // temperatures, the CPV warning with the performance button, thermostat position and
            // CRAC status.
            EditorGroupViewSpec thermalGroup = new EditorGroupViewSpec();
            thermalGroup.Name = "Thermal Properties";
            thermalGroup.Label = "Thermal";
            thermalGroup.ScrollType = Welvoro.Comm.Specs.ScrollTypes.Vertical;
            target.Add(thermalGroup);

            guiAid.UpdateContainerViewSpec(thermalGroup, context);

            VerticalLayoutViewSpec thermalPropertiesVertLayout = new VerticalLayoutViewSpec();
            thermalPropertiesVertLayout.Dock = Welvoro.Comm.Specs.AlignmentTypes.DockFill;
            thermalPropertiesVertLayout.Name = "ThermalPropertiesLayout";

            thermalPropertiesVertLayout.LeftPadding = 0;
            thermalPropertiesVertLayout.RightPadding = 15;
            thermalPropertiesVertLayout.TopPadding = 0;
            thermalPropertiesVertLayout.BottomPadding = 0;

            thermalGroup.Add(thermalPropertiesVertLayout);

            LineGroupViewSpec thermalLineGroup = new LineGroupViewSpec();
            thermalLineGroup.Name = "ThermalGroup";
            thermalLineGroup.Label = "";
            thermalLineGroup.Height = -1;
            thermalLineGroup.ShowBorder = false;
            // Labels in this group are capped at 175 wide.
            thermalLineGroup.MaximumLabelWidth = 175;

            thermalPropertiesVertLayout.Add(thermalLineGroup);

            ChoiceViewSpec airFlowSpec = new ChoiceViewSpec();
            airFlowSpec.Name = "Air Flow Specification";
            // Variable Frequency Drive is offered only when the front copy has attached sensors;
            // with none, the list stops at Constant and Fan Curve Data. Choices, labels and
            // available choices hold the same text in both branches.
            if (front.AttachedSensorsGUID.Count == 0)
            {
                airFlowSpec.Choices = "Constant,Fan Curve Data";
                airFlowSpec.ChoiceLabels = "Constant,Fan Curve Data";
                airFlowSpec.AvailableChoices = "Constant,Fan Curve Data";
            }
            else
            {
                airFlowSpec.Choices = "Constant,Fan Curve Data,Variable Frequency Drive";
                airFlowSpec.ChoiceLabels = "Constant,Fan Curve Data,Variable Frequency Drive";
                airFlowSpec.AvailableChoices = "Constant,Fan Curve Data,Variable Frequency Drive";
            }

            guiAid.UpdateViewSpecForPath("Air Flow Specification", airFlowSpec, context);

            // Written after the choice spec is registered, so the temp behind the choice starts on
            // Constant, the first entry in both lists.
            EditorAid.Temp(guiAid, "Air Flow Specification", context).Value = "Constant";

            thermalLineGroup.Add(airFlowSpec);

            //Fan data point button
            ButtonViewSpec fanCurveButton = new ButtonViewSpec();
            // Both data buttons start disabled and are placed right after the air flow choice.
            fanCurveButton.Name = "FanCurve Button";
            fanCurveButton.Label = "Edit Fan Curve Data";
            fanCurveButton.Enabled = false;
            fanCurveButton.Width = 140;
            guiAid.UpdateViewSpecForPath("FanCurve Button", fanCurveButton, context);
            thermalLineGroup.Add(fanCurveButton);

            //VFD button
            ButtonViewSpec vfdButton = new ButtonViewSpec();
            vfdButton.Name = "VFD Button";
            vfdButton.Label = "Edit VFD Data";
            vfdButton.Enabled = false;
            vfdButton.Width = 140;
            guiAid.UpdateViewSpecForPath("VFD Button", vfdButton, context);
            thermalLineGroup.Add(vfdButton);

            guiAid.GetViewSpecForPath("Flow Rate", thermalLineGroup, true, context);

            // Stored values and labels are one string, taken from CracEditorRefresh.CoolingMethods
            // joined with commas, the same separator the other choice lists use.
            ChoiceViewSpec flowSpec = new ChoiceViewSpec();
            flowSpec.Name = "Cooling Method Choice";
            flowSpec.Choices = flowSpec.ChoiceLabels = string.Join(",", CracEditorRefresh.CoolingMethods);
            guiAid.UpdateViewSpecForPath("Cooling Method Choice", flowSpec, context);

            thermalLineGroup.Add(flowSpec);

            // The temperature and capacity editors follow the cooling method in the order supply
            // temperature, temperature drop, cooling capacity, thermostat temperature.
            guiAid.GetViewSpecForPath("Supply Temperature", thermalLineGroup, true, context);


            guiAid.GetViewSpecForPath("Temperature Drop", thermalLineGroup, true, context);
            guiAid.GetViewSpecForPath("Cooling Capacity", thermalLineGroup, true, context);
            guiAid.GetViewSpecForPath("Thermostat Temperature", thermalLineGroup, true, context);

            // Row that holds the optional CPV warning and, after it, the performance button.
            FlowLayoutViewSpec warnLayout = new FlowLayoutViewSpec();
            warnLayout.Name = "Perf Buttons";

            thermalLineGroup.Add(warnLayout);

            // Reads the "CRAC Parameter Variation" item from the current package through the
            // application; its UseCracFailureAnalysis flag decides whether the warning is shown.
            var useCPV = aid.CurrentContext.CurrentPackage["CRAC Parameter Variation"];
            LabelViewSpec warningInfoCpv = new LabelViewSpec();            
            warningInfoCpv.Name = "WarningData";
            warningInfoCpv.Label = "Warning : CPV function has been invoked, all CRAC parameters will be driven by CPV tables.";

            // Only the placement of the warning depends on the flag; the label is built either
            // way, and the performance button is added after it in the same row.
            if (useCPV.UseCracFailureAnalysis)
            {
                warnLayout.Add(warningInfoCpv);
            }

            //Performance data button
            ButtonViewSpec perfDataButton = new ButtonViewSpec();
            perfDataButton.Name = "Performance Button";
            perfDataButton.Label = "Edit Performance Data";
            perfDataButton.Enabled = false;
            perfDataButton.Width = 140;
            perfDataButton.TopMargin = 10;
            perfDataButton.BottomMargin = 10;
            guiAid.UpdateViewSpecForPath("Performance Button", perfDataButton, context);
            warnLayout.Add(perfDataButton);

            // Thermostat position box that sizes itself at layout. Its horizontal layout has four
            // columns and holds the two position radios.
            GroupViewSpec groupTPosLayout = new GroupViewSpec();
            groupTPosLayout.Name = "Thermostat Position";
            groupTPosLayout.Label = "Thermostat Position";
            groupTPosLayout.SetAutoSizeAtLayout = true;
            groupTPosLayout.TopPadding = 50;
            groupTPosLayout.BottomPadding = 5;

            thermalPropertiesVertLayout.Add(groupTPosLayout);


            GridLayoutViewSpec vertLayoutTPos = new HorizontalLayoutViewSpec();
            vertLayoutTPos.Name = "ThermostatPositionHorizontalLayout";
            vertLayoutTPos.Width = -1;
            vertLayoutTPos.NumCols = 4;
            vertLayoutTPos.SetAutoSizeAtLayout = true;
            groupTPosLayout.Add(vertLayoutTPos);

            #region Thermostat Position
            //Return Position button
            var thermostatReturn = new RadioButtonViewSpec();
            thermostatReturn.Name = "Return Position";

            vertLayoutTPos.Add(thermostatReturn);
            
            guiAid.UpdateViewSpecForPath("Return Position", thermostatReturn, context);
            //Supply Position button
            var thermostatSupply = new RadioButtonViewSpec();
            thermostatSupply.Name = "Supply Position";
            vertLayoutTPos.Add(thermostatSupply);
            guiAid.UpdateViewSpecForPath("Supply Position", thermostatSupply, context);

            #endregion

            // CRAC status box: a one-row, three-column grid holding the coil on, coil off and fan
            // only radios.
            LineGroupViewSpec coilStatusGroup = new LineGroupViewSpec();
            coilStatusGroup.Name = "CRACStatus";
            coilStatusGroup.Label = "CRAC Status";
            coilStatusGroup.ShowBorder = true;
            coilStatusGroup.MaximumLabelWidth = 150;

            // Absolute width for the first two columns; the third column uses 30.
            float digitalColWidth = 35f;
            thermalPropertiesVertLayout.Add(coilStatusGroup);

            GridLayoutViewSpec coilOnOffLayout = new GridLayoutViewSpec();
            coilOnOffLayout.Name = "CRACStatus1";
            coilOnOffLayout.Label = "CRAC Status";
            coilOnOffLayout.Height = -1;
            coilOnOffLayout.NumRows = 1;
            coilOnOffLayout.NumCols = 3;
            coilStatusGroup.Add(coilOnOffLayout);

            //First Column - Coil On 
            ColumnViewSpec coilOn = new ColumnViewSpec();
            coilOn.Name = "CoilOnColumn";
            coilOn.ColumnType = Welvoro.Comm.Base.ColumnSizeType.Absolute;
            coilOn.ColumnSize = digitalColWidth;
            coilOnOffLayout.Add(coilOn);

            ColumnViewSpec coilOff = new ColumnViewSpec();
            coilOff.Name = "CoilOffColumn";
            coilOff.ColumnType = Welvoro.Comm.Base.ColumnSizeType.Absolute;
            coilOff.ColumnSize = digitalColWidth;
            coilOnOffLayout.Add(coilOff);

            //Third Column - Fan Only 
            ColumnViewSpec fanOn = new ColumnViewSpec();
            fanOn.Name = "FanOnColumn";
            fanOn.ColumnType = Welvoro.Comm.Base.ColumnSizeType.Absolute;
            fanOn.ColumnSize = 30f;
            coilOnOffLayout.Add(fanOn);

            #region Coil On/Off/FanOnly
            //Coil on button
            RadioButtonViewSpec coilOnButton = new RadioButtonViewSpec();
            coilOnButton.Name = "Local Coil On";
            coilOnButton.TopPadding = 0;
            coilOnOffLayout.Add(coilOnButton);
            guiAid.UpdateViewSpecForPath("Local Coil On", coilOnButton, context);

            // Each radio gets a GridCellViewSpec child that gives its grid position: coil on at
            // column 0, coil off at 1 and fan only at 2, all in row 1.
            var gridOnCell = new GridCellViewSpec();
            gridOnCell.Name = "CellInfo";
            gridOnCell.Row = 1;
            gridOnCell.Column = 0;
            coilOnButton.Add(gridOnCell);

            //Coil off button
            RadioButtonViewSpec coilOffButton = new RadioButtonViewSpec();
            coilOffButton.Name = "Local Coil Off";
            coilOffButton.TopPadding = 0;

            coilOnOffLayout.Add(coilOffButton);
            guiAid.UpdateViewSpecForPath("Local Coil Off", coilOffButton, context);

            var gridOffCell = new GridCellViewSpec();
            gridOffCell.Name = "CellInfo";
            gridOffCell.Row = 1;
            gridOffCell.Column = 1;            
            coilOffButton.Add(gridOffCell);
          

            //Fan on button
            RadioButtonViewSpec fanOnButton = new RadioButtonViewSpec();
            fanOnButton.Name = "Local Fan On";
            fanOnButton.TopPadding = 0;
            coilOnOffLayout.Add(fanOnButton);
            guiAid.UpdateViewSpecForPath("Local Fan On", fanOnButton, context);

            var gridFanCell = new GridCellViewSpec();
            gridFanCell.Name = "CellInfo";
            gridFanCell.Row = 1;
            gridFanCell.Column = 2;
            fanOnButton.Add(gridFanCell);

            #endregion

            // Performance tab: the point count editor above a table of return temperatures against
            // cooling capacity.
            EditorGroupViewSpec performanceGroup = new EditorGroupViewSpec();
            performanceGroup.Name = "Performance";
            performanceGroup.Label = "Performance";
            performanceGroup.ScrollType = Welvoro.Comm.Specs.ScrollTypes.Vertical;
            target.Add(performanceGroup);

            guiAid.UpdateContainerViewSpec(performanceGroup, context);

            VerticalLayoutViewSpec performanceVertLayout = new VerticalLayoutViewSpec();
            performanceVertLayout.Name = "PerformanceVertLayout";
            performanceVertLayout.IgnoreLabels = false;

            performanceGroup.Add(performanceVertLayout);

            guiAid.UpdateContainerViewSpec(performanceVertLayout, context);

            LineGroupViewSpec performanceGroupLine = new LineGroupViewSpec();
            performanceGroupLine.Name = "PerformanceGroup";
            performanceGroupLine.Label = "";
            performanceGroupLine.ShowBorder = false;
            performanceGroupLine.MaximumLabelWidth = 200;

            performanceVertLayout.Add(performanceGroupLine);

            guiAid.UpdateContainerViewSpec(performanceGroupLine, context);

            // The returned editor is kept only to cap its width at 100.
            var perfDataPointsEditor = guiAid.GetViewSpecForPath("NumberOfPerformanceDataPoints", performanceGroupLine, true, context);

            perfDataPointsEditor.MaximumWidth = 100;

            // Three columns: the row label, then the two value paths of each row.
            TableInputListViewSpec perfDataTable = new TableInputListViewSpec();
            perfDataTable.Name = "PerformanceTable";
            // DataPath is set to the aid's GUID, tying the table to the aid that holds the
            // PerformanceReturnTemperature_ and PerformanceData_ temps.
            perfDataTable.DataPath = guiAid.GUID;
            perfDataTable.Height = -1;
            perfDataTable.Width = -1;
            perfDataTable.HasHeader = true;
            perfDataTable.NumCols = 3;
            
            guiAid.UpdateContainerViewSpec(perfDataTable, context);

            // The header order matches the rows below: row number, then the temperature path, then
            // the capacity path.
            perfDataTable.AddHeaderLabels(new List<string>() { "#", "Return Temperature", "Cooling Capacity" });

            // One row is made per slot up to RangeMax, so all ten rows exist whatever the point
            // count. Each row's label is built from i + 1, while its two paths are built from i,
            // which matches the temps created earlier with the same index.
            for (int i = 0; i < numPerfDataPoints.RangeMax; ++i)
            {
                string retTemp = "PerformanceReturnTemperature_" + Py.Str(i);
                string data = "PerformanceData_" + Py.Str(i);

                perfDataTable.AddRowData(Py.Str(i + 1), new List<string>() { retTemp, data }, context);
            }

            performanceVertLayout.Add(perfDataTable);

            // The Beta Mode preference under Advanced/Beta, not the running mode, decides whether
            // the Advanced tab is attached and helps decide whether the repair button shows. The
            // running beta mode governs the reverse-flow button and the library view instead.
            bool beta = ((IPreferencesComm)aid["Preferences"]).GetPreferenceAsBool("Advanced/Beta", "Beta Mode", context);

            EditorGroupViewSpec advancedGroup = new EditorGroupViewSpec();
            advancedGroup.Name = "Advanced";
            advancedGroup.Label = "Advanced";
            advancedGroup.ScrollType = Welvoro.Comm.Specs.ScrollTypes.Vertical;

            // When the preference is off, the group is still filled below but never added to the
            // target.
            if (beta)
            {
                target.Add(advancedGroup);
            }

            guiAid.UpdateContainerViewSpec(advancedGroup, context);

            VerticalLayoutViewSpec advancedLayout = new VerticalLayoutViewSpec();
            advancedLayout.Dock = Welvoro.Comm.Specs.AlignmentTypes.DockFill;
            advancedLayout.Name = "AdvancedVertLayout";

            advancedGroup.Add(advancedLayout);
            guiAid.UpdateContainerViewSpec(advancedLayout, context);

            // EditorSnap.Build receives the advanced layout and the preferred length units and is
            // called before the flow groups are added, so whatever it places comes first.
            EditorSnap.Build(guiAid, advancedLayout, currentLengthUnits, context);

            // Borderless line holding the Reversed Flow editor and the automatic spacing editor,
            // whose width is capped at 200.
            LineGroupViewSpec dirGroup = new LineGroupViewSpec();
            dirGroup.Name = "Reverse Flow";
            dirGroup.Label = "";
            dirGroup.ShowBorder = false;

            advancedLayout.Add(dirGroup);

            guiAid.GetViewSpecForPath("Reversed Flow", dirGroup, true, context);

            var labelAutoSpacing = guiAid.GetViewSpecForPath("Autodistribute Spacing", dirGroup, true, context);

            labelAutoSpacing.MaximumWidth = 200;

            // Held at true, so the three fill and flow groups below are always visible.
            var bLegacyLayout = true;

            // Fill Returns and Fill Supplies editors, with labels capped at 150.
            LineGroupViewSpec fillFlowGroup = new LineGroupViewSpec();
            fillFlowGroup.Name = "Fill Flows";
            fillFlowGroup.Label = "";
            fillFlowGroup.ShowBorder = false;
            fillFlowGroup.MaximumLabelWidth = 150;

            fillFlowGroup.Visible = bLegacyLayout;

            advancedLayout.Add(fillFlowGroup);

            guiAid.GetViewSpecForPath("Fill Returns", fillFlowGroup, true, context);
            guiAid.GetViewSpecForPath("Fill Supplies", fillFlowGroup, true, context);


            // Line holding only the Flow Directions Locked editor.
            LineGroupViewSpec fillFlowAdvancedGroup = new LineGroupViewSpec();
            fillFlowAdvancedGroup.Name = "FlowAdvanced";
            fillFlowAdvancedGroup.Label = "";
            fillFlowAdvancedGroup.ShowBorder = false;
            fillFlowAdvancedGroup.MaximumLabelWidth = 150;

            fillFlowAdvancedGroup.Visible = bLegacyLayout;

            advancedLayout.Add(fillFlowAdvancedGroup);

            guiAid.GetViewSpecForPath("Flow Directions Locked", fillFlowAdvancedGroup, true, context);
 
            // Bordered box, at most 350 wide, showing the four flow-short strings, which start
            // empty from the temps registered near the top.
            LineGroupViewSpec fillFlowAdvancedGroupInfo = new LineGroupViewSpec();
            fillFlowAdvancedGroupInfo.Name = "FlowAdvancedInfo";
            fillFlowAdvancedGroupInfo.Label = "Flow Short String";
            fillFlowAdvancedGroupInfo.ShowBorder = true;

            fillFlowAdvancedGroupInfo.Visible = bLegacyLayout;

            fillFlowAdvancedGroupInfo.RightPadding = 15;
            fillFlowAdvancedGroupInfo.MaximumWidth = 350; 

            advancedLayout.Add(fillFlowAdvancedGroupInfo);

            guiAid.GetViewSpecForPath("Return Direction Short", fillFlowAdvancedGroupInfo, true, context);
            guiAid.GetViewSpecForPath("Supply Direction Short", fillFlowAdvancedGroupInfo, true, context);
            guiAid.GetViewSpecForPath("Return Normal", fillFlowAdvancedGroupInfo, true, context);
            guiAid.GetViewSpecForPath("Supply Normal", fillFlowAdvancedGroupInfo, true, context);
            

            // The repair button is always enabled; its visibility alone depends on the modes.
            ButtonViewSpec repairButton = new ButtonViewSpec();
            repairButton.Name = "RepairBtn";
            repairButton.Label = "Force Repair";
            repairButton.Width = 140;
            repairButton.Enabled = true;
            // Visible in admin or debug running mode, or when the Beta Mode preference is on.
            repairButton.Visible = (adminMode || debug || beta);

            guiAid.UpdateViewSpecForPath("RepairBtn", repairButton, context);

            advancedLayout.Add(repairButton);

            EditorLibraryViewSpec libraryView = new EditorLibraryViewSpec();
            // The library view is always added to the target but is visible only in beta or admin
            // running mode.
            libraryView.Visible = context.CurrentApplication.IsRunningInBetaMode(context) || context.CurrentApplication.IsRunningInAdminMode(context);
            target.Add(libraryView);

            guiAid.UpdateContainerViewSpec(libraryView, context);

            // An analyzer is created and handed to the aid together with the target only in debug
            // running mode.
            if (context.CurrentApplication.IsRunningInDebugMode(context))
            {
                EditorAnalyzerViewSpec analyzer = new EditorAnalyzerViewSpec();
                guiAid.InitializeAnalyzer(analyzer, target, context);
            }
            
        }
        
    }
                           
}
