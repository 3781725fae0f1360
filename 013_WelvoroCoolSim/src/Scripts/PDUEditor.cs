/*
 * Builds the editor form for a PDU object when a rule asks for a view spec. CanRun accepts only a
 * "BuildSpec" action whose "Target" object is an EditorViewSpec. DoWork then gets a GUI setup aid
 * from that target and checks that the front copy is a PDU. It registers display labels and
 * temporary values with the aid, then fills the target with nested groups and layouts: General,
 * Geometry, Specifications, an Advanced group that is attached only in beta mode, a library group
 * and an analyzer. Temporary values are registered, and some are given defaults, before the view
 * specs that refer to their paths are requested.
 */
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.CoolSim.Scripts
{
    [Welvoro.Comm.Utils.CompiledScriptAttribute("PDUEditor")]
    public class PDUEditor : Welvoro.Comm.Utils.CompiledScriptEntry
    {
        /// <summary>
        /// Returns true only when the "RuleAction" data item equals "BuildSpec" and CommFactory
        /// reports the "Target" object's type as an EditorViewSpec. Both tests feed one cannotRun
        /// flag, and the result is its negation.
        /// </summary>
        public override bool CanRun(ICommContext context)
        {
            bool cannotRun = false;

            dynamic action = context.GetDataItem("RuleAction");
            // The static Equals(object, object) is used, so a null action or one of another type
            // counts as a mismatch rather than throwing.
            if (!Equals(action, "BuildSpec"))
            {
                cannotRun = true;
            }

            dynamic item = context.GetObject("Target");
            // Because !cannotRun is tested first, the type check is skipped once the action test
            // has already failed.
            if (!cannotRun && !CommFactory.IsOfType(item.GetType(), "EditorViewSpec"))
            {
                cannotRun = true;
            }

            return !cannotRun;
        }

        /// <summary>
        /// Reuses the same "Target" object that CanRun checked, and takes from it the setup aid
        /// through which every data value, label and view spec below is registered.
        /// </summary>
        public override void DoWork(ICommContext context)
        {
            dynamic item = context.GetObject("Target");
            IGuiSetupAid myAid = item.GetGuiAid();

            dynamic frontCopy = myAid.GetFrontCopy(context);

            // When the edited object is not a PDU, the method returns before any label, temporary
            // value or group is added, so the target spec is left unchanged.
            if (!CommFactory.IsOfType(frontCopy.GetType(), "PDU"))
            {
                return;
            }

            // labels
            myAid.AddLabel("Flow", "Flow Direction");
            // AddLabel pairs a data path with its display text. Several labels differ from their
            // paths; for example, "End Point X" is shown as "Length (X)" and "End Point Y" as
            // "Height (Y)".
            myAid.AddLabel("MakerName", "Manufacturer");
            myAid.AddLabel("ModelName", "Model");
            myAid.AddLabel("ReferenceId", "Library Reference");
            myAid.AddLabel("Start Point X", "Start (X)");
            myAid.AddLabel("Start Point Z", "Start (Z)");
            myAid.AddLabel("Start Point Y", "Start (Y)");
            myAid.AddLabel("End Point X", "Length (X)");
            myAid.AddLabel("End Point Z", "Width (Z)");
            myAid.AddLabel("End Point Y", "Height (Y)");
            myAid.AddLabel("Heat Load", "Heat Load");
            myAid.AddLabel("Flow Rate", "Flow Rate");
            myAid.AddLabel("DeltaT", "DeltaT");
            myAid.AddLabel("Color", "Color");
            myAid.AddLabel("HighMeshDensityOnInletAndOutlet", "High mesh density on inlet and outlet");
            myAid.AddLabel("Turning Vane Height", "Height");
            myAid.AddLabel("Standard", "Standard");
            myAid.AddLabel("Turning Vane", "Turning Vane");
            myAid.AddLabel("Plug Fan", "Plug Fan");
            myAid.AddLabel("Plug Fan Diameter", "Diameter");
            myAid.AddLabel("Plug Fan Height", "Height");
            myAid.AddLabel("Return Position", "Return");
            myAid.AddLabel("Supply Position", "Supply");
            myAid.AddLabel("NumberOfIo", "Number of Inlets/Outlets");

            // Each name in this array becomes a BoolComm temporary with Value false.
            string[] myBoolNames = { "Turning Vane", "Local Fan On", "Local Coil On", "Local Coil Off", "RebuildBoundaries", "DoRepair", "DoFullRepair", "AutoDistributeSupplyBoundaries", "AutoDistributeReturnBoundaries", "ChangeDefaults", "RefreshAll" };

            foreach (string s in myBoolNames)
            {
                BoolComm aComm = new BoolComm();
                aComm.Name = s;
                aComm.Value = false;

                myAid.AddToTemp(aComm, context);
            }

            // The preferred length units are looked up once. They are shared by every length field
            // below and are also passed to EditorSnap.Build for the advanced section.
            string myPreferredUnits = context.CurrentMainApplication.GetPreferredUnitsForQuantity("Length", context);

            // Nine length paths become DoubleComm temporaries with Quantity "Length" and the
            // preferred units. No value is set here; the turning-vane and plug-fan values are
            // assigned later.
            string[] myLengths = {"End Point X", "End Point Z", "End Point Y",
				"Start Point X", "Start Point Z", "Start Point Y",
				"Turning Vane Height", "Plug Fan Diameter", "Plug Fan Height" };

            foreach (string s in myLengths)
            {
                DoubleComm d = new DoubleComm();
                d.Name = s;
                d.Quantity = "Length";
                d.PreferredUnits = myPreferredUnits;

                myAid.AddToTemp(d, context);

            }

            // This BoolComm is built through the constructor that takes false, rather than by
            // setting Value.
            BoolComm refreshAll = new BoolComm(false);
            refreshAll.Name = "RefreshAll";

            myAid.AddToTemp(refreshAll, context);

            // The inlet/outlet count is limited to the range 1 to 50 and starts at 1.
            IntegerComm numberOfIo = new IntegerComm();
            numberOfIo.Name = "NumberOfIo";
            numberOfIo.RangeMax = 50;
            numberOfIo.RangeMin = 1;
            numberOfIo.Value = 1;
            myAid.AddToTemp(numberOfIo, context);

            // spec creation
            EditorGroupViewSpec myGeneralGroup = new EditorGroupViewSpec();

            myGeneralGroup.Name = "General";
            myGeneralGroup.Label = "General";
            myGeneralGroup.ScrollType = Welvoro.Comm.Specs.ScrollTypes.Both;

            // The group is attached to the target before UpdateContainerViewSpec is called on it,
            // which is the order used for every group here.
            item.Add(myGeneralGroup);

            myAid.UpdateContainerViewSpec(myGeneralGroup, context);

            VerticalLayoutViewSpec myGeneralVert = new VerticalLayoutViewSpec();
            myGeneralVert.Dock = AlignmentTypes.DockFill;
            myGeneralVert.Name = "GeneralVertLayout";
            myGeneralVert.Height = -1;

            // The General group holds one vertical layout. Its rows are two borderless line
            // groups: one for flow, maker and model, and one for color.
            myGeneralGroup.Add(myGeneralVert);

            LineGroupViewSpec myGroup1 = new LineGroupViewSpec();

            myGroup1.Name = "Group1";
            myGroup1.Label = "";
            myGroup1.ShowBorder = false;

            myGeneralVert.Add(myGroup1);

            ChoiceViewSpec myFlow = new ChoiceViewSpec();
            myFlow.Name = "Flow";
            // Choices and ChoiceLabels are parallel comma-separated lists matched by position.
            // "Downflow" displays as "Down Flow", "Frontflow" as "Front Flow" and "Upflow" as "Up
            // Flow".
            myFlow.Choices = "Downflow,Frontflow,Upflow";
            myFlow.ChoiceLabels = "Down Flow,Front Flow,Up Flow";

            myAid.UpdateViewSpecForPath("Flow", myFlow, context);

            myGroup1.Add(myFlow);

            LibraryReferenceViewSpec myLibrary = new LibraryReferenceViewSpec();
            myLibrary.Name = "ReferenceId";

            myAid.UpdateViewSpecForPath("ReferenceId", myLibrary, context);

            // GetViewSpecForPath is given myGroup1 as the container for the generated spec. These
            // fields are never added to a group through an explicit Add call.
            myAid.GetViewSpecForPath("MakerName", myGroup1, true, context);
            myAid.GetViewSpecForPath("ModelName", myGroup1, true, context);

            LineGroupViewSpec myColorGroup = new LineGroupViewSpec();
            myColorGroup.Name = "ColorGroup";
            myColorGroup.Label = "";
            myColorGroup.ShowBorder = false;
            myGeneralVert.Add(myColorGroup);

            myAid.GetViewSpecForPath("Color", myColorGroup, true, context);

            // geometry
            EditorGroupViewSpec myGeomGroup = new EditorGroupViewSpec();

            myGeomGroup.Name = "Geometry";
            myGeomGroup.Label = "Geometry";
            myGeomGroup.ScrollType = Welvoro.Comm.Specs.ScrollTypes.Both;

            item.Add(myGeomGroup);

            // The Geometry group follows the same attach-then-update order. Its vertical layout
            // scrolls and holds button, start point, end point, supply and return sections.
            myAid.UpdateContainerViewSpec(myGeomGroup, context);

            VerticalLayoutViewSpec myGeomVert = new VerticalLayoutViewSpec();
            myGeomVert.AutoScroll = true;
            myGeomVert.Name = "GeometryVertLayout";
            myGeomVert.Height = -1;

            myGeomGroup.Add(myGeomVert);

            FlowLayoutViewSpec myReverseFlow = new FlowLayoutViewSpec();
            myReverseFlow.Name = "Reverse Buttons";
            myGeomVert.Add(myReverseFlow);

            // Both buttons are 150 wide and sit in one flow layout. Each is registered with the
            // aid under its own name, which is also its label's source path.
            ButtonViewSpec mySwapFlow = new ButtonViewSpec();
            mySwapFlow.Name = "Swap Flow";
            mySwapFlow.Label = "Reverse Flow Direction";
            mySwapFlow.Width = 150;

            myAid.UpdateViewSpecForPath("Swap Flow", mySwapFlow, context);


            myReverseFlow.Add(mySwapFlow);

            ButtonViewSpec myRotate = new ButtonViewSpec();
            myRotate.Name = "Rotate";
            myRotate.Label = "Rotate";
            myRotate.Width = 150;

            myAid.UpdateViewSpecForPath("Rotate", myRotate, context);


            myReverseFlow.Add(myRotate);


            LineGroupViewSpec myStartPointGroup = new LineGroupViewSpec();
            myStartPointGroup.Name = "StartPointGroup";
            myStartPointGroup.Height = 115;
            myStartPointGroup.Label = "";
            myStartPointGroup.ShowBorder = false;
            myGeomVert.Add(myStartPointGroup);

            // The three start coordinates share one borderless group, and the end coordinates get
            // a separate group below. The end coordinates carry the Length, Width and Height
            // labels set earlier.
            myAid.GetViewSpecForPath("Start Point X", myStartPointGroup, true, context);
            myAid.GetViewSpecForPath("Start Point Z", myStartPointGroup, true, context);
            myAid.GetViewSpecForPath("Start Point Y", myStartPointGroup, true, context);

            LineGroupViewSpec myEndPointGroup = new LineGroupViewSpec();
            myEndPointGroup.Name = "EndPointGroup";
            myEndPointGroup.Label = "";
            myEndPointGroup.ShowBorder = false;
            myEndPointGroup.Height = 120;
            myGeomVert.Add(myEndPointGroup);

            myAid.UpdateContainerViewSpec(myEndPointGroup, context);

            myAid.GetViewSpecForPath("End Point X", myEndPointGroup, true, context);
            myAid.GetViewSpecForPath("End Point Z", myEndPointGroup, true, context);
            myAid.GetViewSpecForPath("End Point Y", myEndPointGroup, true, context);

            LineGroupViewSpec mySupplyInputsGroup = new LineGroupViewSpec();
            mySupplyInputsGroup.Name = "SupplyInputs";
            mySupplyInputsGroup.Width = 110;
            mySupplyInputsGroup.Label = "Supply Inputs";
            mySupplyInputsGroup.ShowBorder = true;
            myGeomVert.Add(mySupplyInputsGroup);

            myAid.UpdateContainerViewSpec(mySupplyInputsGroup, context);

            // One boolean temporary is registered for each supply option before the radio buttons
            // that use those paths are created.
            string[] flowBoundaries = { "Standard", "Turning Vane", "Plug Fan", "Turning Vane New" };

            foreach (string s in flowBoundaries)
            {
                BoolComm choiceComm = new BoolComm();
                choiceComm.Name = s;
                myAid.AddToTemp(choiceComm, context);
            }

            RadioButtonViewSpec myStandard = new RadioButtonViewSpec();
            myStandard.Name = "Standard";
            myStandard.Label = "Standard";
            // Only "Standard" is given a value here (true). It is the one supply radio option
            // explicitly switched on when the form is built.
            dynamic standardBool = myAid.GetData("Standard", context);
            standardBool.Value = true;
            mySupplyInputsGroup.Add(myStandard);

            myAid.UpdateViewSpecForPath("Standard", myStandard, context);

            RadioButtonViewSpec myTurningVane = new RadioButtonViewSpec();
            myTurningVane.Name = "Turning Vane";
            myTurningVane.Label = "Turning Vane";
            mySupplyInputsGroup.Add(myTurningVane);

            myAid.UpdateViewSpecForPath("Turning Vane", myTurningVane, context);

            ((dynamic)myAid.GetData("Turning Vane Height", context)).Value = 0.4572;
            // The turning-vane height gets its default before its view spec is requested.
            // Requesting it places the field in the supply group directly after the Turning Vane
            // radio button.
            myAid.GetViewSpecForPath("Turning Vane Height", mySupplyInputsGroup, true, context);

            RadioButtonViewSpec myPlugFan = new RadioButtonViewSpec();
            myPlugFan.Name = "Plug Fan";
            myPlugFan.Label = "Plug Fan";
            mySupplyInputsGroup.Add(myPlugFan);

            myAid.UpdateViewSpecForPath("Plug Fan", myPlugFan, context);

            ((dynamic)myAid.GetData("Plug Fan Diameter", context)).Value = 0.25;
            ((dynamic)myAid.GetData("Plug Fan Height", context)).Value = 0.25;
            // Both plug-fan sizes are set to 0.25 just above. Their fields follow the Plug Fan
            // radio button, and then comes the inlet/outlet count limited to 1 to 50.
            myAid.GetViewSpecForPath("Plug Fan Diameter", mySupplyInputsGroup, true, context);
            myAid.GetViewSpecForPath("Plug Fan Height", mySupplyInputsGroup, true, context);
            myAid.GetViewSpecForPath("NumberOfIo", mySupplyInputsGroup, true, context);

            ButtonViewSpec myButtonSupply = new ButtonViewSpec();
            myButtonSupply.Name = "ModifiedSupplyButton";
            myButtonSupply.Label = "Modify Supply";
            myButtonSupply.Width = 120;
            myButtonSupply.Enabled = true;
            mySupplyInputsGroup.Add(myButtonSupply);
            // The Modify Supply button is added directly to the supply group, while the return
            // section places its button inside a horizontal layout.
            myAid.UpdateViewSpecForPath("ModifiedSupplyButton", myButtonSupply, context);


            LineGroupViewSpec myReturnInputsGroup = new LineGroupViewSpec();
            HorizontalLayoutViewSpec myReturnButtonLayout = new HorizontalLayoutViewSpec();
            // The horizontal layout is added before the group's name and label are set. The button
            // is added to that layout afterwards.
            myReturnInputsGroup.Add(myReturnButtonLayout);
            myReturnInputsGroup.Name = "SupplyReturnInputs";
            myReturnInputsGroup.Width = 110;
            myReturnInputsGroup.Label = "Return Inputs";
            myReturnInputsGroup.ShowBorder = true;
            myGeomVert.Add(myReturnInputsGroup);

            myAid.UpdateContainerViewSpec(myReturnInputsGroup, context);

            ButtonViewSpec myButtonReturn = new ButtonViewSpec();
            myButtonReturn.Name = "ModifiedReturnButton";
            myButtonReturn.Label = "Modify Return";
            myButtonReturn.Width = 120;
            myButtonReturn.Enabled = true;
            myReturnButtonLayout.Add(myButtonReturn);
            myAid.UpdateViewSpecForPath("ModifiedReturnButton", myButtonReturn, context);

            // specifications
            EditorGroupViewSpec myEditorGroup = new EditorGroupViewSpec();

            myEditorGroup.Name = "Specifications";
            myEditorGroup.Label = "Specifications";

            item.Add(myEditorGroup);

            // The Specifications group holds a scrolling vertical layout containing one borderless
            // thermal group and a notes label beneath it.
            myAid.UpdateContainerViewSpec(myEditorGroup, context);

            VerticalLayoutViewSpec myThermalLayout = new VerticalLayoutViewSpec();
            myThermalLayout.AutoScroll = true;
            myThermalLayout.Name = "ThermalPropertiesLayout";
            myThermalLayout.Height = -1;

            myEditorGroup.Add(myThermalLayout);

            LineGroupViewSpec myThermalGroup = new LineGroupViewSpec();

            myThermalGroup.Name = "ThermalGroup";
            myThermalGroup.Label = "";
            myThermalGroup.Height = 200;
            myThermalGroup.ShowBorder = false;

            myThermalLayout.Add(myThermalGroup);

            myAid.GetViewSpecForPath("Heat Load", myThermalGroup, true, context);


            // The spec returned for "Flow Rate" is kept so it can be disabled after DeltaT is
            // added. This leaves heat load and DeltaT editable and flow rate shown but disabled.
            dynamic myFlowRate = myAid.GetViewSpecForPath("Flow Rate", myThermalGroup, true, context);
            myAid.GetViewSpecForPath("DeltaT", myThermalGroup, true, context);
            myFlowRate.Enabled = false;


            LabelViewSpec myNotes = new LabelViewSpec();
            myNotes.Name = "Notedata";
            myNotes.LeftPadding = 5;
            myNotes.RightPadding = 5;
            myThermalLayout.Add(myNotes);

            // Reads the boolean "Beta Mode" preference under "Advanced/Beta" from the
            // "Preferences" entry of the current application, cast to a container.
            bool showAdvanced = ((IPreferencesComm)((IContainerComm)context.CurrentApplication)["Preferences"]).GetPreferenceAsBool("Advanced/Beta", "Beta Mode", context);

            EditorGroupViewSpec myAdvancedGroup = new EditorGroupViewSpec();

            myAdvancedGroup.Name = "Advanced";
            myAdvancedGroup.Label = "Advanced";

            // Outside beta mode the Advanced group is not attached to the target. It is still
            // updated and filled with the mesh settings and snap controls below.
            if (showAdvanced)
            {
                item.Add(myAdvancedGroup);
            }

            myAid.UpdateContainerViewSpec(myAdvancedGroup, context);

            VerticalLayoutViewSpec myAdvancedLayout = new VerticalLayoutViewSpec();
            myAdvancedLayout.AutoScroll = true;
            myAdvancedLayout.Name = "AdvancedVertLayout";
            myAdvancedLayout.Height = -1;

            myAdvancedGroup.Add(myAdvancedLayout);

            myAid.UpdateContainerViewSpec(myAdvancedLayout, context);

            LineGroupViewSpec myMeshGroup = new LineGroupViewSpec();

            myMeshGroup.Name = "MeshSettings";
            myMeshGroup.Label = "Mesh Settings";
            myMeshGroup.ShowBorder = true;
            // The mesh group caps label width at 150 and holds the single inlet/outlet mesh
            // density flag.
            myMeshGroup.MaximumLabelWidth = 150;

            myAdvancedLayout.Add(myMeshGroup);

            myAid.GetViewSpecForPath("HighMeshDensityOnInletAndOutlet", myMeshGroup, true, context);

            // Passes the aid, the advanced layout, the preferred length units and the context to
            // EditorSnap.Build.
            EditorSnap.Build(myAid, myAdvancedLayout, myPreferredUnits, context);

            EditorLibraryViewSpec myLibraryGroup = new EditorLibraryViewSpec();

            // The library group is attached with no name or label set here, then updated like the
            // other groups.
            item.Add(myLibraryGroup);

            myAid.UpdateContainerViewSpec(myLibraryGroup, context);

            EditorAnalyzerViewSpec myAnalyzerGroup = new EditorAnalyzerViewSpec();

            // The analyzer group is not added with item.Add. Instead, it is handed to
            // InitializeAnalyzer together with the target.
            myAid.InitializeAnalyzer(myAnalyzerGroup, item, context);
        }
    }
}
