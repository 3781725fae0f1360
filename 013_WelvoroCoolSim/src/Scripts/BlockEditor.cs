/*
 * Implements a compiled script named BlockEditor that first decides whether it applies to a
 * request and then lays out an editor for a block. CanRun accepts only a RuleAction of "BuildSpec"
 * whose Target is an EditorViewSpec and whose front copy is not a PDU. DoWork checks the same
 * front copy again before building anything. It registers display labels and temporary typed
 * values with the Target's IGuiSetupAid, then builds view specs named after those value paths. Two
 * editor groups, Geometry and Advanced, are added to the Target, followed by the snap controls and
 * the analyzer.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.CoolSim.Scripts
{
    [CompiledScript("BlockEditor")]
    public class BlockEditor:CompiledScriptEntry
    {
        /// <summary>
        /// Returns true only when all three checks pass: the RuleAction equals "BuildSpec", the
        /// Target's runtime type is an EditorViewSpec, and the front copy from the Target's GUI aid
        /// is not a PDU.
        /// </summary>
        public override bool CanRun(ICommContext context)
        {
            bool cannotRun = false;
            // RuleAction is read as dynamic and compared with the static object.Equals, so a null
            // RuleAction simply counts as a mismatch rather than throwing.
            dynamic RuleAction = context.GetDataItem("RuleAction");
            if (!Equals(RuleAction, "BuildSpec"))
            {
                cannotRun = true;
            }
            // The flag test comes first, so the type check is skipped once an earlier check has
            // failed.
            dynamic Target = context.GetObject("Target");
            if (cannotRun==false && !CommFactory.IsOfType(Target.GetType(), "EditorViewSpec"))
            {
                cannotRun = true;
            }
            // GetGuiAid and GetFrontCopy run only once the checks above have passed.
            if (cannotRun)
            {
                return false;
            }
            // GetGuiAid is resolved at run time on the dynamic Target, and its result is assigned
            // to the interface type.
            IGuiSetupAid GuiAid = Target.GetGuiAid();
            // The front copy comes from the GUI aid, not from the Target itself, so the PDU test
            // looks at the object that will actually be edited.
            dynamic frontCopy = GuiAid.GetFrontCopy(context);
            if (cannotRun == false && CommFactory.IsOfType(frontCopy.GetType(), "PDU"))
            {
                cannotRun = true;
            }
            // The result is the inverse of the accumulated flag, so any single failed check yields
            // false.
            return !(cannotRun);
        }

        /// <summary>
        /// Builds the whole editor in one pass. Temporary values must be registered with guiAid
        /// before the view specs that refer to them by path are built, which is why the labels and
        /// AddToTemp calls come first.
        /// </summary>
        public override void DoWork(ICommContext context)
        {
            dynamic CurrentMainApp = context.CurrentApplication;
            dynamic RootDocument = CurrentMainApp.Session.CurrentContext.CurrentRootDocument;
            // Common labels
            dynamic Target = context.GetObject("Target");
            // This is the same aid CanRun used, so both methods see the same front copy.
            IGuiSetupAid guiAid = Target.GetGuiAid();
            //Only blocks that are not PDUs are edited here
            dynamic TempTarget = guiAid.GetFrontCopy(context);
            // Unlike CanRun, this also requires the front copy to be an IBlock. A non-block or a
            // PDU returns before any label, value or view spec is added, which leaves the Target
            // untouched.
            if (!CommFactory.IsOfType(TempTarget.GetType(), "IBlock") || CommFactory.IsOfType(TempTarget.GetType(), "PDU")) return;
            // AddLabel maps a value path to its display text. The End Point paths are shown as
            // sizes, not positions: X and Z read as "Dimension" and Y as "Height".
            guiAid.AddLabel("Start Point X", "Start (X)");
            guiAid.AddLabel("Start Point Z", "Start (Z)");
            guiAid.AddLabel("Start Point Y", "Start (Y)");
            guiAid.AddLabel("BlockType", "Type");
            guiAid.AddLabel("BlockShape", "Shape");
            guiAid.AddLabel("End Point X", "Dimension (X)");
            guiAid.AddLabel("End Point Z", "Dimension (Z)");
            guiAid.AddLabel("End Point Y", "Height (Y)");
            guiAid.AddLabel("Horizontal", "Horizontal");
            guiAid.AddLabel("Vertical", "Vertical");
            guiAid.AddLabel("Regular", "Regular");
            guiAid.AddLabel("Irregular", "Irregular");
            // Both dynamic floats carry the same "Diameter" label.
            guiAid.AddLabel("DynamicFloat1", "Diameter");
            guiAid.AddLabel("DynamicFloat2", "Diameter");
            guiAid.AddLabel("Plane", "Plane");
            guiAid.AddLabel("Color", "Color");
            guiAid.AddLabel("NumberOfVerts", "Number of Sides");
            guiAid.AddLabel("RotationAxis", "Around Axis");
            guiAid.AddLabel("Absolute Values", "Display Absolute Values");
            guiAid.AddLabel("AbsoluteValueChanged", "Absolute Value Changed");
            guiAid.AddLabel("DoImmediateRepair", "Do Immediate Repair");
            guiAid.AddLabel("DoTranslationApplyOnly", "Do Translation Apply Only");
            guiAid.AddLabel("DoTranslationAndSizeApplyOnly", "Do Translation And Size Apply Only");
            //Code to adjust display to size of the window
            BoolComm BoolCommWindowSize = new BoolComm { Name = "WindowSizeCheck", Value = true };
            // The window-size flag is registered as true before the other booleans and sits
            // outside both arrays below.
            guiAid.AddToTemp(BoolCommWindowSize, context);
            // These three start true while their partners in the next array start false. This
            // gives the Vertical/Horizontal and Regular/Irregular radio pairs built later exactly
            // one selected member each.
            string[] BoolNamesTrue = {"Absolute Values", "Vertical", "Regular"};
            foreach (string BoolName in BoolNamesTrue)
            {
                guiAid.AddToTemp(new BoolComm { Name = BoolName, Value = true }, context);
            }
            string[] BoolNames = {"Horizontal", "Irregular",
                "DoImmediateRepair", "AbsoluteValueChanged", "DoTranslationApplyOnly", "DoTranslationAndSizeApplyOnly"};
            foreach (string BoolName in BoolNames)
            {
                guiAid.AddToTemp(new BoolComm { Name = BoolName, Value = false}, context);
            }

            //Build Geometry preference GUI
            string LengthUnit = context.CurrentMainApplication.GetPreferredUnitsForQuantity("Length", context);
            // Each name here matches a label added above, so every coordinate, dimension and
            // diameter field is a DoubleComm of quantity "Length" in the same preferred unit.
            string[] PreferredUnits = { "DynamicFloat2", "DynamicFloat1", "End Point X", "End Point Z", 
                "End Point Y", "Start Point X",  "Start Point Z", "Start Point Y" };
            foreach(string PreferredUnit in PreferredUnits)
            {
                guiAid.AddToTemp(new DoubleComm {Name = PreferredUnit, Quantity = "Length", 
                    PreferredUnits = LengthUnit}, context);
            }
            
            // The comma-separated acceptable values are reused later as both the choices and the
            // labels of the matching ChoiceViewSpec, so this string is the single place that list
            // is defined.
            StringComm BlockShape = new StringComm() { Name = "BlockShape", AcceptableValuesAsString = "Rectangular,Cylindrical,Polygonal" };
            guiAid.AddToTemp(BlockShape, context);
            // SelectedVertex is later passed as the second path when the vertex list manager is
            // bound, holding which row of the vertex list is selected.
            StringComm SelectedVertex1 = new StringComm() { Name = "SelectedVertex" };
            guiAid.AddToTemp(SelectedVertex1, context);
            // The wall plane offers two planes, while PolyPlane below offers three. The extra one
            // is X-Z.
            StringComm WallPlane = new StringComm() { Name = "Plane", AcceptableValuesAsString = "X-Y,Y-Z" };
            guiAid.AddToTemp(WallPlane, context);
            StringComm PolyPlane = new StringComm() { Name = "PolyPlane", AcceptableValuesAsString = "X-Y,Y-Z,X-Z" };
            guiAid.AddToTemp(PolyPlane, context);
            // RangeMin of 3 keeps the side count at a polygon minimum. No maximum is set.
            IntegerComm NumberOfVerts = new IntegerComm() { Name = "NumberOfVerts", RangeMin = 3 };
            guiAid.AddToTemp(NumberOfVerts, context);
            // This pair list has the same name as the PairListManagerViewSpec built in the
            // Advanced tab, which is bound to it by that path.
            PairCommListComm VertexListAdvancedComm = new PairCommListComm() { Name = "Vertex List Advanced",};
            guiAid.AddToTemp(VertexListAdvancedComm, context);
            // First of the two top-level groups added to the Target. Its internal name is
            // "General" but it displays as "Geometry".
            EditorGroupViewSpec EditorGroupViewSpec = new EditorGroupViewSpec
            {
                Name = "General",
                Label = "Geometry",
                ScrollType = ScrollTypes.Vertical,
            };
            Target.Add(EditorGroupViewSpec);
            guiAid.UpdateContainerViewSpec(EditorGroupViewSpec, context);

            //Vertical Layout
            VerticalLayoutViewSpec VertLayout = new VerticalLayoutViewSpec
            {
             Name = "GeneralVertLayout",
             Width = -1,
             Height = -1,
             TopMargin = 5,
             RightMargin = 5,
             BottomMargin = 5,
             LeftMargin = 5,
             BottomPadding = 5,
             TopPadding = 5,
             LeftPadding = 5,
             RightPadding = 5,
             Dock = AlignmentTypes.DockFill
            };
            // The vertical layout fills the group through DockFill. Width and Height of -1 are
            // passed through as given, and all later Geometry rows are added to it in order, top
            // to bottom.
            EditorGroupViewSpec.Add(VertLayout);
            guiAid.UpdateContainerViewSpec(VertLayout, context);
            //Line Group 1
            var BlockInfoLineGroup = new LineGroupViewSpec
            {
                Name = "BlockMainControls",
                Label = "",
                ShowBorder = false,
            };
            VertLayout.Add(BlockInfoLineGroup);
            //Choice BlockType
            ChoiceViewSpec BlockTypeChoice = new ChoiceViewSpec()
            {
                Name = "BlockType",
                AvailableChoices = "General,Column,Beam,BeamX,BeamZ,CableTrayOH,CableTrayUF,InRoom,Plenum,Ceiling,NotSpecified",
                ChoiceLabels = "General,Column,General Beam,Beam Along X-Axis,Beam Along Z-Axis,Cable Tray OH,Cable Tray UF,In Room,Plenum,Ceiling,Not Specified",
                Choices = "Column,InRoom,Plenum,Ceiling",
            };
            // This spec is updated through guiAid before it is added to its line group, while most
            // specs below are added first and updated afterwards.
            guiAid.UpdateViewSpecForPath("BlockType", BlockTypeChoice, context);
            BlockInfoLineGroup.Add(BlockTypeChoice);
            //Choice Block Shape
            ChoiceViewSpec BlockShapeChoice = new ChoiceViewSpec()
            {
                Name = "BlockShape",
                Choices = BlockShape.AcceptableValuesAsString,
                ChoiceLabels = BlockShape.AcceptableValuesAsString,
            };
            guiAid.UpdateViewSpecForPath("BlockShape", BlockShapeChoice, context);
            BlockInfoLineGroup.Add(BlockShapeChoice);
            //Line Group 2
            GroupViewSpec RadioButtonDirection = new GroupViewSpec { Name = "Geometry Preference", Label = "", Visible = false };
            VertLayout.Add(RadioButtonDirection);
            guiAid.UpdateContainerViewSpec(RadioButtonDirection, context);
            //Horizontal layout
            GridLayoutViewSpec RadioButtonDirectionHLayout = new GridLayoutViewSpec
            {
                Name = "Block Orientation",
                Width = -1,
                NumRows = 2,
                NumCols = 5
            };
            RadioButtonDirection.Add(RadioButtonDirectionHLayout);
            // Column sizes are percentages, 40, 100, 50, 50 and 40, given in column order.
            RadioButtonDirectionHLayout.Add(new ColumnViewSpec() { Name = "Spacer1", ColumnType = ColumnSizeType.Percent, ColumnSize = 40});
            RadioButtonDirectionHLayout.Add(new ColumnViewSpec() { Name = "VertCol", ColumnType = ColumnSizeType.Percent, ColumnSize = 100 });
            RadioButtonDirectionHLayout.Add(new ColumnViewSpec() { Name = "HorizCol1", ColumnType = ColumnSizeType.Percent, ColumnSize = 50 });
            RadioButtonDirectionHLayout.Add(new ColumnViewSpec() { Name = "HorizCol2", ColumnType = ColumnSizeType.Percent, ColumnSize = 50 });
            RadioButtonDirectionHLayout.Add(new ColumnViewSpec() { Name = "Spacer2", ColumnType = ColumnSizeType.Percent, ColumnSize = 40 });
            RadioButtonDirectionHLayout.Add(new RowViewSpec() { Name = "Row1", RowType = RowSizeType.Percent, RowSize = 30 });
            RadioButtonDirectionHLayout.Add(new RowViewSpec() { Name = "Row2", RowType = RowSizeType.Percent, RowSize = 30 });
            // The radio buttons are named after the boolean paths registered earlier, so they pick
            // up the true/false defaults set for "Vertical" and "Horizontal".
            RadioButtonViewSpec VerticalRadioButton = new RadioButtonViewSpec { Name = "Vertical" };
            RadioButtonDirectionHLayout.Add(VerticalRadioButton);
            guiAid.UpdateViewSpecForPath("Vertical", VerticalRadioButton, context);
            // Each control gets its grid position from a child GridCellViewSpec named "CellInfo",
            // not from a property on the control.
            VerticalRadioButton.Add(new GridCellViewSpec() { Name = "CellInfo", Row = 0, Column = 1 });
            RadioButtonViewSpec HorizontalRadioButton = new RadioButtonViewSpec { Name = "Horizontal" };
            RadioButtonDirectionHLayout.Add(HorizontalRadioButton);
            guiAid.UpdateViewSpecForPath("Horizontal", HorizontalRadioButton, context);
            HorizontalRadioButton.Add(new GridCellViewSpec() { Name = "CellInfo", Row = 0, Column = 2, ColumnSpan = 2 });
            //Horizontal Plane label
            var RadioButtonPlaneLabel = new LabelViewSpec
            {
                Name = "PlaneLabel",
                Label = "Plane",
            };
            RadioButtonDirectionHLayout.Add(RadioButtonPlaneLabel);
                RadioButtonPlaneLabel.Add(new GridCellViewSpec() { Name = "CellInfo", Row = 1, Column = 2 });
            //Horizontal Plane Choice
            ChoiceViewSpec RadioButtonPlaneChoice = new ChoiceViewSpec()
            {
                Name = "Plane",
                Choices = WallPlane.AcceptableValuesAsString,
                ChoiceLabels = WallPlane.AcceptableValuesAsString,
            };
            RadioButtonDirectionHLayout.Add(RadioButtonPlaneChoice);
            guiAid.UpdateViewSpecForPath("Plane", RadioButtonPlaneChoice, context);
                RadioButtonPlaneChoice.Add(new GridCellViewSpec() { Name = "CellInfo", Row = 1, Column = 3 });
            //Horizontal Spacer label
            var RadioButtonSpacerLabelLayout = new LabelViewSpec
            {
                Name = "SpacerLabel",
                Label = " ",
            };
            RadioButtonDirectionHLayout.Add(RadioButtonSpacerLabelLayout);
                RadioButtonSpacerLabelLayout.Add(new GridCellViewSpec() { Name = "CellInfo", Row = 1, Column = 4 });
                
            //Line Group 3
            GroupViewSpec PolygonDisplayLineGroup = new GroupViewSpec
            {
                Name = "Polygon Type Group",
                Label = "",
                Height = -1,
                Width = -1,
                Visible = false
            };
            VertLayout.Add(PolygonDisplayLineGroup);
            guiAid.UpdateContainerViewSpec(PolygonDisplayLineGroup, context);
            //Poly Direction Horizontal layout
            GridLayoutViewSpec PolygonDirectionHLayout = new GridLayoutViewSpec
            {
                Name = "Polygon Type Horizontal Layout",
                Width = -1,
                NumRows = 2,
                NumCols = 5
            };
            PolygonDisplayLineGroup.Add(PolygonDirectionHLayout);
            PolygonDirectionHLayout.Add(new ColumnViewSpec() { Name = "Spacer1", ColumnType = ColumnSizeType.Percent, ColumnSize = 20 });
            PolygonDirectionHLayout.Add(new ColumnViewSpec() { Name = "Poly1", ColumnType = ColumnSizeType.Percent, ColumnSize = 20 });
            PolygonDirectionHLayout.Add(new ColumnViewSpec() { Name = "Poly2", ColumnType = ColumnSizeType.Percent, ColumnSize = 20 });
            PolygonDirectionHLayout.Add(new ColumnViewSpec() { Name = "Spacer2", ColumnType = ColumnSizeType.Percent, ColumnSize = 20 });
            PolygonDirectionHLayout.Add(new ColumnViewSpec() { Name = "Spacer3", ColumnType = ColumnSizeType.Percent, ColumnSize = 20 });
            PolygonDirectionHLayout.Add(new RowViewSpec() { Name = "Row1", RowType = RowSizeType.Percent, RowSize = 30 });
            PolygonDirectionHLayout.Add(new RowViewSpec() { Name = "Row2", RowType = RowSizeType.Percent, RowSize = 30 });

            //Regular Radio Button
            RadioButtonViewSpec RegularRadioButton = new RadioButtonViewSpec { Name = "Regular", Dock = AlignmentTypes.None };
            PolygonDirectionHLayout.Add(RegularRadioButton);
            guiAid.UpdateViewSpecForPath("Regular", RegularRadioButton, context);
            RegularRadioButton.Add(new GridCellViewSpec() { Name = "CellInfo", Row = 0, Column = 1 });
            //Irregular Radio Button
            RadioButtonViewSpec IrregularRadioButton = new RadioButtonViewSpec { Name = "Irregular", Dock = AlignmentTypes.None };
            PolygonDirectionHLayout.Add(IrregularRadioButton);
            guiAid.UpdateViewSpecForPath("Irregular", IrregularRadioButton, context);
            IrregularRadioButton.Add(new GridCellViewSpec() { Name = "CellInfo", Row = 0, Column = 2, ColumnSpan = 2 });
            //Poly Plane label layout
            var PolygonDirectionPlaneLabel = new LabelViewSpec
            {
                Name = "PlaneLabel",
                Label = "Plane",
            };
            PolygonDirectionHLayout.Add(PolygonDirectionPlaneLabel);
            PolygonDirectionPlaneLabel.Add(new GridCellViewSpec() { Name = "CellInfo", Row = 1, Column = 2 });
            //Poly Plane Choice
            ChoiceViewSpec PolygonDirectionPlaneChoice = new ChoiceViewSpec()
            {
                Name = "PolyPlane",
                Choices = PolyPlane.AcceptableValuesAsString,
                ChoiceLabels = PolyPlane.AcceptableValuesAsString,
            };
            PolygonDirectionHLayout.Add(PolygonDirectionPlaneChoice);
            guiAid.UpdateViewSpecForPath("PolyPlane", PolygonDirectionPlaneChoice, context);
            // This grid section uses suffixed child names, "CellInfo_4", "CellInfo_5" and
            // "SpacerLabel_6", while the orientation grid reuses plain "CellInfo" and
            // "SpacerLabel".
            PolygonDirectionPlaneChoice.Add(new GridCellViewSpec() { Name = "CellInfo_4", Row = 1, Column = 3 });
            //Poly Spacer label layout
            var PolygonDirectionSpacerLabelLayout = new LabelViewSpec
            {
                Name = "SpacerLabel_6",
                Label = " ",
            };
            PolygonDirectionHLayout.Add(PolygonDirectionSpacerLabelLayout);
            PolygonDirectionSpacerLabelLayout.Add(new GridCellViewSpec() { Name = "CellInfo_5", Row = 1, Column = 4 });

            //Line Group 4
            var PolygonNumVertLineGroup = new LineGroupViewSpec
            {
                Name = "Number Of Sides Group",
                Label = "",
                ShowBorder = false,
                Visible = false,
            };
            VertLayout.Add(PolygonNumVertLineGroup);
            guiAid.UpdateContainerViewSpec(PolygonNumVertLineGroup, context);
            // GetViewSpecForPath is called with the line group as parent and true as its flag,
            // building the control for the named temporary value in that group. Its return value
            // is not kept here.
            guiAid.GetViewSpecForPath("NumberOfVerts", PolygonNumVertLineGroup, true, context);
            //Line Group 5
            var BlockStartPointLineGroup = new LineGroupViewSpec
            {
                Name = "Start Point Group",
                Label = "",
                ShowBorder = false,
            };
            VertLayout.Add(BlockStartPointLineGroup);
            guiAid.UpdateContainerViewSpec(BlockStartPointLineGroup, context);
            // Start points are requested in X, Z, Y order, which matches the label order
            // registered at the top.
            guiAid.GetViewSpecForPath("Start Point X", BlockStartPointLineGroup, true, context);
            guiAid.GetViewSpecForPath("Start Point Z", BlockStartPointLineGroup, true, context);
            guiAid.GetViewSpecForPath("Start Point Y", BlockStartPointLineGroup, true, context);

            //Line Group 6
            var BlockEndPointLineGroup = new LineGroupViewSpec
            {
                Name = "End Point Group",
                Label = "",
                ShowBorder = false,
            };
            // For this group and the "Geometric Extras" group, the container update runs before
            // the group is added to the vertical layout. Elsewhere, the add comes first.
            guiAid.UpdateContainerViewSpec(BlockEndPointLineGroup, context);

            VertLayout.Add(BlockEndPointLineGroup);
            guiAid.GetViewSpecForPath("End Point X", BlockEndPointLineGroup, true, context);
            guiAid.GetViewSpecForPath("End Point Z", BlockEndPointLineGroup, true, context);
            guiAid.GetViewSpecForPath("End Point Y", BlockEndPointLineGroup, true, context);
            //Line Group 7
            var BlockDynmicLineGroup = new LineGroupViewSpec
            {
                Name = "Geometric Extras",
                Label = "",
                ShowBorder = false,
                Visible = false,
            };
            guiAid.UpdateContainerViewSpec(BlockDynmicLineGroup, context);
            VertLayout.Add(BlockDynmicLineGroup);
            guiAid.GetViewSpecForPath("DynamicFloat1", BlockDynmicLineGroup, true, context);
            guiAid.GetViewSpecForPath("DynamicFloat2", BlockDynmicLineGroup, true, context);
            //Flow Layout for Rotate Buttons
            var RotateFDSButtonLayout = new FlowLayoutViewSpec() { Name = "Rotate Buttons" };
            VertLayout.Add(RotateFDSButtonLayout);
            // Rotation Axis       
            ChoiceViewSpec RotateAxis = new ChoiceViewSpec
            {
                Name = "RotationAxis",
                Choices = "X,Y,Z,NegativeX,NegativeY,NegativeZ",
                AvailableChoices = "X,Y,Z,NegativeX,NegativeY,NegativeZ",
                ChoiceLabels = "Up X,Up Y,Up Z,Down X,Down Y,Down Z",
                Dock = AlignmentTypes.None,
                Width = 55,
                Visible = false
            };
            guiAid.UpdateViewSpecForPath("RotationAxis", RotateAxis, context);
            RotateFDSButtonLayout.Add(RotateAxis);
            RotateAxis.Add(new GridCellViewSpec { Name = "CellInfo", Row = 1, Column = 1, ColumnSpan = 1 });
            //Line Group 8
            var BlockColorLineGroup = new LineGroupViewSpec
            {
                Name = "ColorGroup",
                Label = "",
                ShowBorder = false,
            };
            // The color row is added without an UpdateContainerViewSpec call and holds only the
            // "Color" control.
            VertLayout.Add(BlockColorLineGroup);
            guiAid.GetViewSpecForPath("Color", BlockColorLineGroup, true, context);
            //Advanced Settings
            var liveEditorViewSpec = new EditorGroupViewSpec
            {
                Name = "Advanced",
                Label = "Advanced",
                ScrollType = ScrollTypes.Vertical,
            };
            Target.Add(liveEditorViewSpec);
            guiAid.UpdateContainerViewSpec(liveEditorViewSpec, context);

            //Vertical Layout
            var VertLayoutAdvanced = new VerticalLayoutViewSpec
            {
                Name = "AdvancedVertLayout",
                Width = -1,
                Height = -1,
                Dock = AlignmentTypes.DockFill,
            };
            liveEditorViewSpec.Add(VertLayoutAdvanced);
            // The chained assignment sets all four paddings to 5. Unlike the Geometry layout, no
            // margins are set.
            VertLayoutAdvanced.LeftPadding = VertLayoutAdvanced.RightPadding = VertLayoutAdvanced.TopPadding = VertLayoutAdvanced.BottomPadding = 5;
            guiAid.UpdateContainerViewSpec(VertLayoutAdvanced, context);
            //Absolute Values Line  
            var AdvSettingsLineGroup = new LineGroupViewSpec
            {
                Name = "VertexHeaderGroup",
                Label = "",
                ShowBorder = false,
            };
            VertLayoutAdvanced.Add(AdvSettingsLineGroup);
            guiAid.UpdateContainerViewSpec(AdvSettingsLineGroup, context);            
            // The vertex list label starts hidden.
            var VectorLabel = new LabelViewSpec
            {
                Name = "Vertex List Label",
                Label = "Vertex List",
                Visible = false,
            };
            AdvSettingsLineGroup.Add(VectorLabel);
            guiAid.UpdateViewSpecForPath("Vertex List Label", VectorLabel, context);
            // GetViewSpecForPath returns the spec it built, which is why the absolute-values
            // checkbox can be hidden right after it is created.
            dynamic BoolDispVisible = guiAid.GetViewSpecForPath("Absolute Values", AdvSettingsLineGroup, true, context);
            BoolDispVisible.Visible = false;
            //Vertext List
            var VertexListManagerViewSpec = new PairListManagerViewSpec
            {
                Name = "Vertex List Advanced",
                GridWidth = 160,
                Visible=false,
                ColumnFieldsToDisplay = "Name,X.DisplayValue,Y.DisplayValue",
                ColumnFieldsDisplayNames = "Name,Axis 1,Axis 2",
                EditingType = "Welvoro.Comm.Atoms.DoubleComm",
                MaxInputs=2
            };
            
                //Right panel
                var DisplayMananderAdvancedPanel = new ChartPanelViewSpec
                {
                    Name = "Vertex Display",
                    MaximumWidth = 220,
                };
                // The chart panel is set as the manager's description view rather than added to a
                // layout, so it appears alongside the list. It is capped at 220 wide.
                VertexListManagerViewSpec.SetDescriptionViewSpec(DisplayMananderAdvancedPanel, context);
                guiAid.UpdateViewSpecForPath("Vertex Display", DisplayMananderAdvancedPanel, context);
                // Two chart lines are added to the panel, one named for the vertex line and one
                // for the selected point.
                var Display1 = new ChartLineViewSpec
                {
                    Name = "Vertex Chart Line",                    
                };
                DisplayMananderAdvancedPanel.Add(Display1);
                guiAid.UpdateViewSpecForPath("Vertex Chart Line", Display1, context);
                var Display2 = new ChartLineViewSpec
                {
                    Name = "Vertex Chart Selected Point",                    
                };
                DisplayMananderAdvancedPanel.Add(Display2);
                guiAid.UpdateViewSpecForPath("Vertex Chart Selected Point", Display2, context);
            // This overload binds the manager to two paths at once: the pair list "Vertex List
            // Advanced" and the "SelectedVertex" string. The manager is only then added to the
            // layout.
            guiAid.UpdateViewSpecForPath("Vertex List Advanced", "SelectedVertex", VertexListManagerViewSpec, context);
            VertLayoutAdvanced.Add(VertexListManagerViewSpec);
            
            // Receives the same aid, the Advanced layout and the length unit chosen above, so its
            // fields can use the same unit as the geometry values.
            EditorSnap.Build(guiAid, VertLayoutAdvanced,LengthUnit,context);
            // Created hidden, but not added to the Target or any layout in this method.
            EditorLibraryViewSpec LibraryView = new EditorLibraryViewSpec();
            LibraryView.Visible = false;
            //Editor Analyzer
            EditorAnalyzerViewSpec editorAnalyzerViewSpec = new EditorAnalyzerViewSpec();
            // The analyzer is set up last and is given the Target, by then holding both editor
            // groups, rather than a layout.
            guiAid.InitializeAnalyzer(editorAnalyzerViewSpec, Target, context);
        }
    }
}
