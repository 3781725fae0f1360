/*
 * Builds the tabbed editor layout for a rack row when a rule asks for an editor view spec. CanRun
 * accepts the call only when the context's "RuleAction" item is "BuildSpec" and its "Target"
 * object is of type EditorViewSpec. DoWork then takes the target's GUI aid and checks that the
 * aid's front copy is a RackRow. It registers display labels and hidden temporary data items with
 * preferred units, and builds the General, Geometry, Specifications, Cable Cutouts and Advanced
 * tabs, followed by library and analyzer parts. Each tab is passed to UpdateContainerViewSpec
 * after it is created. Which tabs and controls appear depends on admin, debug and beta flags read
 * from the current application and its preferences.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
namespace Welvoro.CoolSim.Scripts
{
    // Creates the Rack Editor GUI layout that is shown when someone clicks on a CPM Rack in the model tree
    [CompiledScript("RackEditor")]
    public class RackEditor : CompiledScriptEntry
    {
        /// <summary>
        /// Decides whether this script applies to the current context, reading both inputs under
        /// fixed keys. When the action matches, GetType is called on the dynamic target, so a null
        /// Target would fail at that call rather than simply rule the script out.
        /// </summary>
        public override bool CanRun(ICommContext context)
        {
            bool ruledOut = false;
            // The static Equals(object, object) returns false when ruleAction is null, so a
            // missing "RuleAction" item rules the script out. Otherwise the comparison goes
            // through the string's own equality, which is case-sensitive, so "buildspec" also
            // rules it out.
            dynamic ruleAction = context.GetDataItem("RuleAction");
            // ruledOut is set to true when a condition fails, and the method returns its
            // negation.
            if (!Equals(ruleAction, "BuildSpec"))
            {
                ruledOut = true;
            }
            // The target is fetched even when ruledOut is already true. Fetching it does not
            // inspect it; only the guarded check below does.
            dynamic target = context.GetObject("Target");
            // This is checked only when the rule action was BuildSpec, so for any other action
            // target's type is never inspected.
            if (!(ruledOut) && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))
            {
                ruledOut = true;
            }
            // The result is the negation of ruledOut: true only when both checks passed without
            // setting it.
            return !(ruledOut);
        }
        /// <summary>
        /// Assumes CanRun has passed, so target is an editor view spec exposing GetGuiAid. Tabs and
        /// the library view go onto target itself, while labels, data items and field views go
        /// through the GUI aid.
        /// </summary>
        public override void DoWork(ICommContext context)
        {
            dynamic target = context.GetObject("Target");
            // Every label, temporary data item and path lookup below goes through this aid, and
            // its GUID later becomes the cable cutout table's data path.
            IGuiSetupAid setterUIAid = target.GetGuiAid();
            // The type test uses the front copy, not target itself. Any object that is not a
            // RackRow leaves the editor untouched, with no tabs or hidden values added.
            dynamic aCopyOfTarget = setterUIAid.GetFrontCopy(context);
            if (!CommFactory.IsOfType(aCopyOfTarget.GetType(), "RackRow"))
            {
                return;
            }
            // The three mode flags are read once here. showBeta is overwritten further down from
            // the preferences, so the later beta checks do not all use this value.
            bool showAdmin = context.CurrentApplication.IsRunningInAdminMode(context);
            bool showDebug = context.CurrentApplication.IsRunningInDebugMode(context);
            bool showBeta = context.CurrentApplication.IsRunningInBetaMode(context);
            // Each AddLabel pairs a data path with its display text. The display text can differ
            // from the path; for example "End Point X" appears as "Length (X)" in the Row Size
            // group built on the Geometry tab.
            setterUIAid.AddLabel("FlowDirectionChoice", "Flow Direction");
            setterUIAid.AddLabel("MakerName", "Manufacturer");
            setterUIAid.AddLabel("ModelName", "Model");
            setterUIAid.AddLabel("ReferenceId", "Library Reference");
            setterUIAid.AddLabel("NumberOfRacks", "Number of Racks");
            setterUIAid.AddLabel("SpaceBetweenRacks", "Space Between Racks");
            setterUIAid.AddLabel("Start Point X", "Start (X)");
            setterUIAid.AddLabel("Start Point Y", "Start (Y)");
            setterUIAid.AddLabel("Start Point Z", "Start (Z)");
            setterUIAid.AddLabel("End Point X", "Length (X)");
            setterUIAid.AddLabel("End Point Z", "Width (Z)");
            setterUIAid.AddLabel("Color", "Color");
            setterUIAid.AddLabel("Default Duct Color", "Default Duct Color");
            setterUIAid.AddLabel("Vertical Exhaust Duct", "Vertical Exhaust Duct");
            setterUIAid.AddLabel("Vertical Exhaust Duct Height", "Duct Height");
            setterUIAid.AddLabel("Cable Cutouts Individual Rack Specification", "Individual Rack Cable Cutout Specification");
            setterUIAid.AddLabel("Individual Rack Specification", "Individual Rack Specification");
            setterUIAid.AddLabel("Rack Number", "Rack Number");
            setterUIAid.AddLabel("Local Thermal Specification", "Thermal Specification");
            setterUIAid.AddLabel("Local Heat Load", "Heat Load Per Rack");
            setterUIAid.AddLabel("heat rejected by liquid", "% Heat rejected by liquid");
            setterUIAid.AddLabel("Local Flow Rate", "Flow Rate Per Rack");
            setterUIAid.AddLabel("Local Expected Temperature Rise", "Expected Temperature Rise");
            setterUIAid.AddLabel("Local Rack Size X", "Rack Length (X)");
            setterUIAid.AddLabel("Local Rack Size Y", "Rack Height (Y)");
            setterUIAid.AddLabel("Local Rack Size Z", "Rack Width (Z)");
            // This label belongs to a path that is also created below as one of the hidden boolean
            // flags.
            setterUIAid.AddLabel("TranslationChanged", "Translation Changed");
            setterUIAid.AddLabel("Top Arrow Radius", "Top Arrow Radius");
            setterUIAid.AddLabel("Top Arrow Tip Radius", "Top Arrow Tip Radius");
            setterUIAid.AddLabel("Top Arrow Length", "Top Arrow Length");
            setterUIAid.AddLabel("Top Arrow Tip Tail Ratio", @"Top Arrow Tip Tail Ratio %");
            setterUIAid.AddLabel("Top Arrow Color", "Top Arrow Color");
            setterUIAid.AddLabel("Top Arrow Color First", "Leading Rack Arrow Color");
            setterUIAid.AddLabel("Top Arrow Restrain Length", "Top Arrow Restrain Length");
            setterUIAid.AddLabel("Force Renaming Order", "Force Renaming Order");
            setterUIAid.AddLabel("Flow Direction Short", "Flow");
            setterUIAid.AddLabel("Rack Direction Short", "Rack Row");
            setterUIAid.AddLabel("Swap Alignment Pending", "Swap Alignment Pending");
            setterUIAid.AddLabel("Swap Row Direction", "Swap Row Direction");
            // Common hidden data items.
            setterUIAid.AddToTemp(new StringComm() { Name = "Flow Direction Short", Value = "" }, context);
            // The liquid heat share starts at 0 with a lower bound of 0; no upper bound is set
            // here, although its label shows it as a percentage.
            setterUIAid.AddToTemp(new DoubleComm() { Name = "heat rejected by liquid", RangeMin = 0, Value = 0 }, context);
            setterUIAid.AddToTemp(new StringComm() { Name = "Rack Direction Short", Value = "" }, context);
            // RotateNum and LastRackNum are integer counters that both start at zero.
            setterUIAid.AddToTemp(new IntegerComm() { Name = "RotateNum", Value = 0 }, context);
            setterUIAid.AddToTemp(new IntegerComm() { Name = "LastRackNum", Value = 0 }, context);
            // Twelve hidden flags are created, each starting false. They appear in no group built
            // here; only TranslationChanged and Swap Alignment Pending have labels.
            foreach (string aHiddenBoolean in new string[] { "TranslationChanged", "SizeChanged", "RefreshAll", "Swap Alignment Pending", "Do Swap Row Direction", "Estimate Button Pressed", "Individual Value Changed", "Individual Cutout Value Changed", "RackNumChanged", "DoRepair", "Rack Editor used", "Rack Builder Flag Check" })
            {
                setterUIAid.AddToTemp(new BoolComm(false) { Name = aHiddenBoolean }, context);
            }
            // FlowDirectionChoice is created with no value. The choice view built on the General
            // tab is registered for this same path.
            setterUIAid.AddToTemp(new StringComm() { Name = "FlowDirectionChoice" }, context);
            // "Last Rack Number" starts as "All", which matches the only choice offered by the
            // Rack Number selector on the Specifications tab.
            setterUIAid.AddToTemp(new StringComm() { Name = "Last Rack Number", Value = "All" }, context);
            setterUIAid.AddToTemp(new StringComm() { Name = "Local Thermal Specification" }, context);
            setterUIAid.AddToTemp(new StringComm() { Name = "Rack Number" }, context);
            // The Color item backs the color field placed in the General tab's color group.
            setterUIAid.AddToTemp(new ColorComm() { Name = "Color" }, context);
            // Units.
            string lengthUnits = context.CurrentMainApplication.GetPreferredUnitsForQuantity("Length", context);
            string temperatureUnits = context.CurrentMainApplication.GetPreferredUnitsForQuantity("Temperature", context);
            string powerUnits = context.CurrentMainApplication.GetPreferredUnitsForQuantity("Power", context);
            string volumeFlowRateUnits = context.CurrentMainApplication.GetPreferredUnitsForQuantity("VolumeFlowRate", context);
            string rackSpaceUnits = context.CurrentMainApplication.GetPreferredUnitsForQuantity("LengthRackSpacing", context);
            // All eight coordinate and size paths share the Length quantity and start with the
            // preferred length units. The start point and rack size entries may be re-pointed just
            // below.
            foreach (string aLengthPath in new string[] { "End Point X", "End Point Z", "Start Point X", "Start Point Z", "Start Point Y", "Local Rack Size X", "Local Rack Size Z", "Local Rack Size Y" })
            {
                setterUIAid.AddToTemp(new DoubleComm() { Name = aLengthPath, Quantity = "Length", PreferredUnits = lengthUnits }, context);
            }
            // Rack spacing has its own quantity, so its units come from the LengthRackSpacing
            // preference rather than from the general length units.
            setterUIAid.AddToTemp(new DoubleComm() { Name = "SpaceBetweenRacks", Quantity = "LengthRackSpacing", PreferredUnits = rackSpaceUnits }, context);
            setterUIAid.AddToTemp(new DoubleComm() { Name = "Local Expected Temperature Rise", Quantity = "RelativeTemperature", PreferredUnits = temperatureUnits }, context);
            setterUIAid.AddToTemp(new DoubleComm() { Name = "Local Temperature Rise", Quantity = "RelativeTemperature", PreferredUnits = temperatureUnits }, context);
            // Heat load and flow rate each get the units preferred for their own quantity. The
            // heat load units are replaced just below by those stored on the row.
            setterUIAid.AddToTemp(new DoubleComm() { Name = "Local Heat Load", Quantity = "Power", PreferredUnits = powerUnits }, context);
            setterUIAid.AddToTemp(new DoubleComm() { Name = "Local Flow Rate", Quantity = "VolumeFlowRate", PreferredUnits = volumeFlowRateUnits }, context);
            // The start, rack size and heat load fields show in the units kept on the first rack
            // and on the row (the apply keeps them there).
            string[] axes = { "X", "Y", "Z" };
            // The loop stops early when the row has no racks, so an empty row keeps the preferred
            // units set above. Only the first rack is consulted. For i = 1, "Start Point Y" takes
            // the units of Translation[1] and "Local Rack Size Y" takes those of Size[1].
            for (int i = 0; i < 3 && aCopyOfTarget.Racks.Count > 0; i++)
            {
                // EditorAid.Temp is given the same names added to the temporary store above, so
                // the items whose units change are the ones just created.
                EditorAid.Temp(setterUIAid, "Start Point " + axes[i], context).PreferredUnits = aCopyOfTarget.Racks[0].Transform.Translation[i].PreferredUnits;
                EditorAid.Temp(setterUIAid, "Local Rack Size " + axes[i], context).PreferredUnits = aCopyOfTarget.Racks[0].Size[i].PreferredUnits;
            }
            // This override reads the row's HeatLoad rather than a rack, so it runs even when
            // Racks is empty.
            EditorAid.Temp(setterUIAid, "Local Heat Load", context).PreferredUnits = aCopyOfTarget.HeatLoad.PreferredUnits;
            // The rack count is bounded to 1 through 200 and starts at 1.
            setterUIAid.AddToTemp(new IntegerComm() { Name = "NumberOfRacks", RangeMax = 200, RangeMin = 1, Value = 1 }, context);
            EditorGroupViewSpec generalEditor = new EditorGroupViewSpec() { Name = "General", Label = "General", ScrollType = ScrollTypes.Both };
            target.Add(generalEditor);
            // UpdateContainerViewSpec is called after the tab is attached to target, as it is for
            // the other tabs.
            setterUIAid.UpdateContainerViewSpec(generalEditor, context);
            // This layout fills the General tab and holds four groups in order: flow and
            // maker/model, color, duct color, and the bordered top-arrow group.
            VerticalLayoutViewSpec vertLayout = new VerticalLayoutViewSpec() { Name = "GeneralVertLayout", Dock = AlignmentTypes.DockFill, RightPadding = 15, LeftPadding = 5, TopPadding = 5, BottomPadding = 5 };
            generalEditor.Add(vertLayout);
            LineGroupViewSpec makerModelGroup = new LineGroupViewSpec() { Name = "Group1", Label = "", ShowBorder = false };
            vertLayout.Add(makerModelGroup);
            // Choices and ChoiceLabels are comma lists matched by position, so the stored value
            // "FrontTop" is shown as "Front Top".
            ChoiceViewSpec choicesView = new ChoiceViewSpec() { Name = "FlowDirectionChoice", Choices = "FrontRear,FrontTop,FrontRearTop", ChoiceLabels = "Front Rear,Front Top,Front Rear Top" };
            // Hand-built views like this one are registered for their path with
            // UpdateViewSpecForPath and then added to a group explicitly. The GetViewSpecForPath
            // calls instead receive the group and true, and no Add follows them.
            setterUIAid.UpdateViewSpecForPath("FlowDirectionChoice", choicesView, context);
            makerModelGroup.Add(choicesView);
            LibraryReferenceViewSpec libraryView = new LibraryReferenceViewSpec() { Name = "ReferenceId" };
            setterUIAid.UpdateViewSpecForPath("ReferenceId", libraryView, context);
            // Maker and model fields share the line group with the flow direction choice.
            setterUIAid.GetViewSpecForPath("MakerName", makerModelGroup, true, context);
            setterUIAid.GetViewSpecForPath("ModelName", makerModelGroup, true, context);
            LineGroupViewSpec colorGroup = new LineGroupViewSpec() { Name = "ColorGroup", Label = "", ShowBorder = false };
            vertLayout.Add(colorGroup);
            setterUIAid.GetViewSpecForPath("Color", colorGroup, true, context);
            // Default Rack Duct Color 
            LineGroupViewSpec ductcolorGroup = new LineGroupViewSpec() { Name = "ductColorGroup", Label = "", ShowBorder = false };
            vertLayout.Add(ductcolorGroup);
            setterUIAid.GetViewSpecForPath("Default Duct Color", ductcolorGroup, true, context);
            // Arrow group
            LineGroupViewSpec arrowGroup = new LineGroupViewSpec() { Name = "ArrowGroup", Label = "Top Arrow", ShowBorder = true };
            vertLayout.Add(arrowGroup);
            setterUIAid.GetViewSpecForPath("Top Arrow Color", arrowGroup, true, context);
            setterUIAid.GetViewSpecForPath("Top Arrow Color First", arrowGroup, true, context);
            setterUIAid.GetViewSpecForPath("Top Arrow Radius", arrowGroup, true, context);
            setterUIAid.GetViewSpecForPath("Top Arrow Tip Radius", arrowGroup, true, context);
            setterUIAid.GetViewSpecForPath("Top Arrow Length", arrowGroup, true, context);
            // The returned view is dynamic, so MaximumWidth is set without compile-time checking;
            // the ratio field is capped at 200 wide.
            dynamic tipRatioView = setterUIAid.GetViewSpecForPath("Top Arrow Tip Tail Ratio", arrowGroup, true, context);
            tipRatioView.MaximumWidth = 200;
            setterUIAid.GetViewSpecForPath("Top Arrow Restrain Length", arrowGroup, true, context);
            // The Geometry tab follows the same pattern as General: it is created, attached to
            // target, updated, and then filled through a vertical layout.
            EditorGroupViewSpec geometryEditor = new EditorGroupViewSpec() { Name = "Geometry", Label = "Geometry", ScrollType = ScrollTypes.Both };
            target.Add(geometryEditor);
            setterUIAid.UpdateContainerViewSpec(geometryEditor, context);
            VerticalLayoutViewSpec geometryVertLayout = new VerticalLayoutViewSpec() { Name = "GeometryVertLayout", LeftMargin = 5, BottomMargin = 5, TopMargin = 5, LeftPadding = 5, TopPadding = 5, BottomPadding = 5, RightMargin = 10, RightPadding = 10, Dock = AlignmentTypes.DockFill };
            geometryEditor.Add(geometryVertLayout);
            setterUIAid.UpdateContainerViewSpec(geometryVertLayout, context);
            LineGroupViewSpec numberOfRacksGroup = new LineGroupViewSpec() { Name = "NumberOfRacksGroup", Label = "", ShowBorder = false };
            geometryVertLayout.Add(numberOfRacksGroup);
            setterUIAid.UpdateContainerViewSpec(numberOfRacksGroup, context);
            setterUIAid.GetViewSpecForPath("NumberOfRacks", numberOfRacksGroup, true, context);
            setterUIAid.GetViewSpecForPath("SpaceBetweenRacks", numberOfRacksGroup, true, context);
            // The Geometry tab offers only clockwise rotation and flow reversal. The
            // counter-clockwise and 180-degree rotations are on the Advanced tab.
            FlowLayoutViewSpec rotateFlowLayout = new FlowLayoutViewSpec() { Name = "Rotate Buttons" };
            geometryVertLayout.Add(rotateFlowLayout);
            ButtonViewSpec rotateClockwiseBtn = new ButtonViewSpec() { Name = "Rotate Clockwise", Label = "Rotate", Width = 110, RightPadding = 10 };
            setterUIAid.UpdateViewSpecForPath("Rotate Clockwise", rotateClockwiseBtn, context);
            rotateFlowLayout.Add(rotateClockwiseBtn);
            ButtonViewSpec swapFlowBtn = new ButtonViewSpec() { Name = "Swap Flow", Label = "Reverse Flow Direction", Width = 150 };
            setterUIAid.UpdateViewSpecForPath("Swap Flow", swapFlowBtn, context);
            rotateFlowLayout.Add(swapFlowBtn);
            // Group of rack start points.
            LineGroupViewSpec startPointsGroup = new LineGroupViewSpec() { Name = "Rack Start Points", Label = "Start Point", ShowBorder = true };
            geometryVertLayout.Add(startPointsGroup);
            // Fields are placed in X, Z, Y order, the same order used in the rack size group
            // below.
            setterUIAid.GetViewSpecForPath("Start Point X", startPointsGroup, true, context);
            setterUIAid.GetViewSpecForPath("Start Point Z", startPointsGroup, true, context);
            setterUIAid.GetViewSpecForPath("Start Point Y", startPointsGroup, true, context);
            // Group of rack length/width/height (x/z/y).
            LineGroupViewSpec rackSizeGroup = new LineGroupViewSpec() { Name = "Rack Size Group", Label = "Rack Size", ShowBorder = true };
            geometryVertLayout.Add(rackSizeGroup);
            setterUIAid.GetViewSpecForPath("Local Rack Size X", rackSizeGroup, true, context);
            setterUIAid.GetViewSpecForPath("Local Rack Size Z", rackSizeGroup, true, context);
            setterUIAid.GetViewSpecForPath("Local Rack Size Y", rackSizeGroup, true, context);
            // The Row Size group shows the end point paths under the labels "Length (X)" and
            // "Width (Z)".
            LineGroupViewSpec endPointsGroup = new LineGroupViewSpec() { Name = "End Point Group", Label = "Row Size", ShowBorder = true };
            geometryVertLayout.Add(endPointsGroup);
            setterUIAid.UpdateContainerViewSpec(endPointsGroup, context);
            dynamic endXView = setterUIAid.GetViewSpecForPath("End Point X", endPointsGroup, true, context);
            dynamic endZView = setterUIAid.GetViewSpecForPath("End Point Z", endPointsGroup, true, context);
            // Both row-size fields are disabled, so the row length and width can be seen but not
            // typed into in this editor.
            endXView.Enabled = false;
            endZView.Enabled = false;
            // The duct toggle and its height share one bordered line.
            LineGroupViewSpec vertExhaustDuctGroup = new LineGroupViewSpec() { Name = "Vertical Exhaust Duct Group", Label = "", ShowBorder = true };
            geometryVertLayout.Add(vertExhaustDuctGroup);
            setterUIAid.GetViewSpecForPath("Vertical Exhaust Duct", vertExhaustDuctGroup, true, context);
            setterUIAid.GetViewSpecForPath("Vertical Exhaust Duct Height", vertExhaustDuctGroup, true, context);
            // Although its Name is "Thermal Properties", this tab is labelled "Specifications" for
            // the user.
            EditorGroupViewSpec thermalPropertiesEditor = new EditorGroupViewSpec() { Name = "Thermal Properties", Label = "Specifications", ScrollType = ScrollTypes.Both };
            target.Add(thermalPropertiesEditor);
            setterUIAid.UpdateContainerViewSpec(thermalPropertiesEditor, context);
            VerticalLayoutViewSpec thermalPropertiesVertLayout = new VerticalLayoutViewSpec() { Name = "ThermalPropertiesLayout", LeftMargin = 5, BottomMargin = 5, TopMargin = 5, RightMargin = 5, LeftPadding = 5, TopPadding = 5, BottomPadding = 5, RightPadding = 20 };
            vertLayout.Dock = AlignmentTypes.DockFill;
            thermalPropertiesEditor.Add(thermalPropertiesVertLayout);
            // Specification group
            LineGroupViewSpec thermalGroup = new LineGroupViewSpec() { Name = "ThermalGroup", Label = "", ShowBorder = false };
            thermalPropertiesVertLayout.Add(thermalGroup);
            dynamic individualRackThermalSpecView = setterUIAid.GetViewSpecForPath("Individual Rack Specification", thermalGroup, true, context);
            // Hidden at first
            individualRackThermalSpecView.Visible = false;
            // The rack selector starts with the single choice "All". Its height is fixed at 30.
            ChoiceViewSpec thermalSpecRackNumberChoiceView = new ChoiceViewSpec() { Name = "Rack Number", Choices = "All", ChoiceLabels = "All", Height = 30 };
            setterUIAid.UpdateViewSpecForPath("Rack Number", thermalSpecRackNumberChoiceView, context);
            thermalGroup.Add(thermalSpecRackNumberChoiceView);
            setterUIAid.GetViewSpecForPath("Local Heat Load", thermalGroup, true, context);
            setterUIAid.GetViewSpecForPath("heat rejected by liquid", thermalGroup, true, context);
            // The temperature-rise item stays part of the group but is hidden with zero height, so
            // it takes no space. Only the expected rise below is shown.
            dynamic tempRiseView = setterUIAid.GetViewSpecForPath("Local Temperature Rise", thermalGroup, true, context);
            tempRiseView.Visible = false;
            tempRiseView.Height = 0;
            // Group of the expected temp rise.
            LineGroupViewSpec expectedTempRiseGroup = new LineGroupViewSpec() { Name = "Expected Flow Rate Group", Label = "", ShowBorder = false };
            thermalPropertiesVertLayout.Add(expectedTempRiseGroup);
            setterUIAid.GetViewSpecForPath("Local Expected Temperature Rise", expectedTempRiseGroup, true, context);
            // Group of the flow rate.
            LineGroupViewSpec bottomGroup = new LineGroupViewSpec() { Name = "BottomGroup", Label = "", ShowBorder = false };
            thermalPropertiesVertLayout.Add(bottomGroup);
            // Flow rate per rack is disabled, so it is shown but not edited directly.
            dynamic flowRateView = setterUIAid.GetViewSpecForPath("Local Flow Rate", bottomGroup, true, context);
            flowRateView.Enabled = false;
            setterUIAid.GetViewSpecForPath("Individual Rack Specification", bottomGroup, true, context);
            // The Rack Builder button is 420 wide and enabled when it is built.
            ButtonViewSpec buildRackWizard = new ButtonViewSpec() { Name = "Rack Builder", Label = "Rack Builder…", Width = 420, Height = 25, Enabled = true };
            setterUIAid.UpdateViewSpecForPath("Rack Builder", buildRackWizard, context);
            bottomGroup.Add(buildRackWizard);
            // In beta mode the cable cutout note is also added under the Rack Builder button on
            // the Specifications tab.
            if (showBeta)
            {
                LabelViewSpec cutoutNote = new LabelViewSpec() { Name = "Notedata", Label = "Note : Cable Cutouts are not supported if Rack Builder is used." };
                bottomGroup.Add(cutoutNote);
            }
            // The Cable Cutouts tab is always built but only attached outside beta mode is
            // skipped: it goes onto target only in beta mode.
            EditorGroupViewSpec cableCutoutsEditor = new EditorGroupViewSpec() { Name = "Cable Cutouts", Label = "Cable Cutouts", ScrollType = ScrollTypes.Both };
            if (showBeta)
            {
                target.Add(cableCutoutsEditor);
            }
            // The update and all the children below run whether or not the tab was attached, so
            // the cutout table is always built.
            setterUIAid.UpdateContainerViewSpec(cableCutoutsEditor, context);
            VerticalLayoutViewSpec cableCutoutsVertLayout = new VerticalLayoutViewSpec() { Name = "CableCutoutsLayout", RightPadding = 20 };
            cableCutoutsEditor.Add(cableCutoutsVertLayout);
            LineGroupViewSpec cableCutoutsGroup = new LineGroupViewSpec() { Name = "CableCutoutsGroup", Label = "", TopPadding = 3, LeftPadding = 3, ShowBorder = false };
            cableCutoutsVertLayout.Add(cableCutoutsGroup);
            setterUIAid.UpdateContainerViewSpec(cableCutoutsGroup, context);
            LabelViewSpec cableCutoutNote = new LabelViewSpec() { Name = "Notedata", Label = "Note : Cable Cutouts are not supported if Rack Builder is used." };
            cableCutoutsGroup.Add(cableCutoutNote);
            setterUIAid.GetViewSpecForPath("Cable Cutouts Individual Rack Specification", cableCutoutsGroup, true, context);
            // The table's data path is the GUI aid's GUID. It has five columns and a header, with
            // Height -1 and at most one visible row, and its first column takes 12 percent of the
            // width.
            TableInputListViewSpec specificationTable = new TableInputListViewSpec() { Name = "SpecificationsTable", DataPath = setterUIAid.GUID, HasHeader = true, NumCols = 5, Height = -1, MaximumVisibleRows = 1, FirstColumnPercentWidth = float.Parse("12") };
            setterUIAid.UpdateContainerViewSpec(specificationTable, context);
            // The five headers match NumCols. The first column holds the row label and the other
            // four hold the per-row data paths.
            List<string> headerList = new List<string>() { "Rack #", "Cable Cutout", "Length (Z)", "Width (X)", "% Open Area" };
            specificationTable.AddHeaderLabels(headerList);
            // Five rows are built for indices 0 to 4. Each row's paths end in Py.Str(row) while
            // its label is built from row + 1, so the label runs one ahead of the path suffix.
            for (int row = 0; row < 5; row++)
            {
                List<string> rowData = new List<string>() { "UseCableCutout_" + Py.Str(row), "CableCutoutLength_" + Py.Str(row), "CableCutoutWidth_" + Py.Str(row), "CableCutoutOpenArea_" + Py.Str(row) };
                specificationTable.AddRowData(Py.Str(row + 1), rowData, context);
            }
            cableCutoutsVertLayout.Add(specificationTable);
            // From here on, the Advanced tab and the repair button follow the "Beta Mode"
            // preference under "Advanced/Beta" instead of IsRunningInBetaMode. The explicit cast
            // throws if the "Preferences" item is not an IPreferencesComm.
            showBeta = ((IPreferencesComm)context.CurrentApplication["Preferences"]).GetPreferenceAsBool("Advanced/Beta", "Beta Mode", context);
            // Visible is true on the Advanced tab itself, but the tab reaches target only when the
            // preference flag is set.
            EditorGroupViewSpec advancedEditor = new EditorGroupViewSpec() { Name = "Advanced", Label = "Advanced", Visible = true, ScrollType = ScrollTypes.Both };
            if (showBeta)
            {
                target.Add(advancedEditor);
            }
            setterUIAid.UpdateContainerViewSpec(advancedEditor, context);
            // The Advanced layout scrolls itself and is given Height -1, unlike the fixed layouts
            // on the other tabs.
            VerticalLayoutViewSpec advancedVertLayout = new VerticalLayoutViewSpec() { AutoScroll = true, Name = "AdvancedVertLayout", Height = -1 };
            advancedEditor.Add(advancedVertLayout);
            setterUIAid.UpdateContainerViewSpec(advancedVertLayout, context);
            // Group for bottom row buttons.
            FlowLayoutViewSpec bottomRowFlowLayout = new FlowLayoutViewSpec() { Name = "Extra Buttons" };
            advancedVertLayout.Add(bottomRowFlowLayout);
            ButtonViewSpec swapAlignmentBtn = new ButtonViewSpec() { Name = "Swap Alignment", Label = "Swap Alignment", Width = 120 };
            setterUIAid.UpdateViewSpecForPath("Swap Alignment", swapAlignmentBtn, context);
            bottomRowFlowLayout.Add(swapAlignmentBtn);
            ButtonViewSpec reverseRowDirectionBtn = new ButtonViewSpec() { Name = "Reverse Row Direction", Label = "Reverse Row Direction", Width = 150 };
            setterUIAid.UpdateViewSpecForPath("Reverse Row Direction", reverseRowDirectionBtn, context);
            bottomRowFlowLayout.Add(reverseRowDirectionBtn);
            ButtonViewSpec rotateCounterClockwiseBtn = new ButtonViewSpec() { Name = "Rotate Counter Clockwise", Label = "Rotate Counter-Clockwise", Width = 150 };
            setterUIAid.UpdateViewSpecForPath("Rotate Counter Clockwise", rotateCounterClockwiseBtn, context);
            bottomRowFlowLayout.Add(rotateCounterClockwiseBtn);
            ButtonViewSpec rotateHalfTurnBtn = new ButtonViewSpec() { Name = "Rotate 180", Label = "Rotate 180", Width = 90 };
            setterUIAid.UpdateViewSpecForPath("Rotate 180", rotateHalfTurnBtn, context);
            bottomRowFlowLayout.Add(rotateHalfTurnBtn);
            // Editor snap
            EditorSnap.Build(setterUIAid, advancedVertLayout, lengthUnits, context);
            // The Direction Info group is visible only in admin mode. It shows the two short
            // direction strings that were created empty above.
            LineGroupViewSpec directionInfoGroup = new LineGroupViewSpec() { Name = "Direction Info", Visible = showAdmin, ShowBorder = true, MaximumWidth = 350, RightPadding = 15, Label = "Flow Short String" };
            advancedVertLayout.Add(directionInfoGroup);
            setterUIAid.GetViewSpecForPath("Flow Direction Short", directionInfoGroup, true, context);
            setterUIAid.GetViewSpecForPath("Rack Direction Short", directionInfoGroup, true, context);
            // The Misc group is also visible only in admin mode.
            LineGroupViewSpec miscGroup = new LineGroupViewSpec() { Name = "Misc Group", Label = "", MaximumWidth = 350, RightPadding = 15, Visible = showAdmin, ShowBorder = true };
            advancedVertLayout.Add(miscGroup);
            // Force regenerate and reconfigure all data if botched.
            ButtonViewSpec repairButton = new ButtonViewSpec() { Name = "RepairBtn", Label = "Force Repair", Width = 140, Enabled = true, Visible = showDebug || showAdmin || showBeta };
            setterUIAid.UpdateViewSpecForPath("RepairBtn", repairButton, context);
            miscGroup.Add(repairButton);
            // The library view is added to target after the tabs and is updated the same way as a
            // tab.
            EditorLibraryViewSpec editorLibraryView = new EditorLibraryViewSpec();
            target.Add(editorLibraryView);
            setterUIAid.UpdateContainerViewSpec(editorLibraryView, context);
            EditorAnalyzerViewSpec analyzerView = new EditorAnalyzerViewSpec();
            // The analyzer is set up on target last, once every tab has been added.
            setterUIAid.InitializeAnalyzer(analyzerView, target, context);
        }
    }
}
