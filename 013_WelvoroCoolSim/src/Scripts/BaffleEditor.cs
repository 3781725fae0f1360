/*
 * Builds the editor layout for a baffle when the host asks for a view spec. CanRun lets the script
 * run only when the context's "RuleAction" item equals "BuildSpec" and the "Target" object is an
 * EditorViewSpec. DoWork gets the target's GUI aid and stops unless the object being edited is a
 * Baffle. It then registers labels and temporary values, and adds a Geometry tab, an Air Flow tab,
 * an Advanced tab (attached only in beta mode), a library view and an analyzer. Each temporary
 * value is added to the aid before any view spec is requested for its path.
 */
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;

namespace Welvoro.CoolSim.Scripts
{
    /// <summary>
    /// The script is registered under the name "BaffleEditor", separately from the class name.
    /// </summary>
    [CompiledScript("BaffleEditor")]
    public
    class
    BaffleEditor:CompiledScriptEntry
    {
        /// <summary>
        /// Returns true only when both checks pass. The flag is named for the negative case, so the
        /// result is its inverse.
        /// </summary>
        public override bool CanRun(ICommContext context)
        {
            bool isNotRun = false;

            var ruleActionDyn = context.GetDataItem("RuleAction");
            // This is the static object.Equals, so a missing (null) item compares unequal and
            // blocks the run.
            if(!Equals(ruleActionDyn, "BuildSpec")) isNotRun = true;
    
            var targetDyn = context.GetObject("Target");
            // Once the rule action has failed, the && short-circuit skips the type check, so
            // GetType is only called on the target when the action is "BuildSpec".
            if(!isNotRun && !CommFactory.IsOfType(targetDyn.GetType(), "EditorViewSpec"))
                isNotRun = true;

            return !isNotRun;
        }

        public override void DoWork(ICommContext context)
        {
            // The target is dynamic, so GetGuiAid and the later Add calls are bound at run time
            // against whatever view spec type was passed in.
            dynamic targetDyn = context.GetObject("Target");    
            IGuiSetupAid guiAid = targetDyn.GetGuiAid();
            // The front copy is the object being edited. Its type, not the target's, decides
            // whether any layout is built.
            var editable = guiAid.GetFrontCopy(context);

            // A non-baffle target makes this return with nothing added, even though CanRun
            // accepted it.
            if(!CommFactory.IsOfType(editable.GetType(), "Baffle")) return;

            // Each AddLabel pairs a data path with its display text. For example, "Size.Y" is
            // shown as "Height", "Rotation Angle2" as "Rotation Angle", and "Notedata" as a single
            // space.
            guiAid.AddLabel("Location","Location");
            guiAid.AddLabel("Plane","Plane");
            guiAid.AddLabel("Start Point X", "Start (X)");
            guiAid.AddLabel("Start Point Z", "Start (Z)");
            guiAid.AddLabel("Start Point Y", "Start (Y)");
            guiAid.AddLabel("Size.X", "Length (X)");
            guiAid.AddLabel("Size.Z", "Length (Z)");
            guiAid.AddLabel("Size.Y", "Height");
            guiAid.AddLabel("Use End Points", "Use End Points");
            guiAid.AddLabel("Use Size","Use Size");
            guiAid.AddLabel("Notedata"," ");
            guiAid.AddLabel("Choose Start Points","Choose Start Points");
            guiAid.AddLabel("Choose End Points","Choose End Points");
            guiAid.AddLabel("Select Axis","Select Axis");
            guiAid.AddLabel("Rotation Angle2","Rotation Angle");
            guiAid.AddLabel("End Point X", "End (X)");
            guiAid.AddLabel("End Point Z", "End (Z)");
            guiAid.AddLabel("End Point Y", "End (Y)");
            guiAid.AddLabel("Percent Open Area","% Open Area");
            guiAid.AddLabel("Allow Flow","Allow Air Flow Through Baffle");
            guiAid.AddLabel("Color","Color");

            // The two geometry-preference radio buttons are backed by temporary boolean values
            // named after their paths.
            foreach (string path in new string[] { "Use End Points","Use Size" })
            {
                guiAid.AddToTemp(new BoolComm() { Name = path }, context);
            }
            // Start and end point fields take their units from the Size.X value, so all length
            // inputs display in the same units.
            string units = EditorAid.Data(guiAid, "Size.X", context).PreferredUnits;
            foreach (string path in new string[] { "End Point X", "End Point Z", "End Point Y",
                "Start Point X", "Start Point Z", "Start Point Y" })
            {
                // Each point coordinate becomes a temporary length value, so the
                // GetViewSpecForPath calls below can find it by path.
                guiAid.AddToTemp(new DoubleComm() { Name = path, Quantity = "Length", PreferredUnits = units }, context);
            }

            
            // The tab is added to the target before its container spec is updated through the aid.
            var geometryTab = new EditorGroupViewSpec() { Name = "Geometry", Label = "Geometry", ScrollType = ScrollTypes.Both };
            targetDyn.Add(geometryTab);
            guiAid.UpdateContainerViewSpec(geometryTab, context);

            var masterviewspec = new VerticalLayoutViewSpec() { Name = "GeneralVertLayout", Dock = AlignmentTypes.DockTop, LeftMargin = 5, BottomMargin = 5, TopMargin = 5, RightMargin = 5, LeftPadding = 5, TopPadding = 5, BottomPadding = 5, RightPadding = 5 };
            geometryTab.Add(masterviewspec);
            var locationPlaneGroup = new LineGroupViewSpec() { Name = "Group1", Label = "", ShowBorder = false };
    
            masterviewspec.Add(locationPlaneGroup);

            // Choices, AvailableChoices and ChoiceLabels are parallel comma lists matched by
            // position, so "InPlenum" shows as "In Plenum".
            var locationVS = new ChoiceViewSpec() { Name = "Location", AvailableChoices = "Custom,InRoom,InPlenum,InCeiling,", ChoiceLabels = "General,In Room,In Plenum,In Ceiling,", Choices = "Custom,InRoom,InPlenum,InCeiling,"};
            guiAid.UpdateViewSpecForPath("Location", locationVS, context);
            locationPlaneGroup.Add(locationVS);

            // Plane codes map by position to the dashed labels: XY to X-Y, YZ to Y-Z, XZ to X-Z.
            var planeVS = new ChoiceViewSpec() { Name = "Plane", Choices = "XY,YZ,XZ", ChoiceLabels = "X-Y,Y-Z,X-Z", AvailableChoices = "XY,YZ,XZ"};
            guiAid.UpdateViewSpecForPath("Plane", planeVS, context);
            locationPlaneGroup.Add(planeVS);

            var startPointGroup = new LineGroupViewSpec() { Name = "Group2", Label = "", ShowBorder = false };
            masterviewspec.Add(startPointGroup);
    
            // The start point fields always appear; the end point fields in endPointGroup follow
            // the "Use End Points" / "Use Size" choice made in geometryPreferenceGroup.
            guiAid.GetViewSpecForPath("Start Point X", startPointGroup, true, context);
            guiAid.GetViewSpecForPath("Start Point Z", startPointGroup, true, context);
            guiAid.GetViewSpecForPath("Start Point Y", startPointGroup, true, context);
            GroupViewSpec geometryPreferenceGroup = new GroupViewSpec() { Name = "Geometry Preference", Label = "Geometry Preference" };
            masterviewspec.Add(geometryPreferenceGroup);
            // The two radio buttons share this single horizontal layout inside the "Geometry
            // Preference" group.
            HorizontalLayoutViewSpec endPoint = new HorizontalLayoutViewSpec() { Name = "EndPointHorizLayout", Width = -1, NumCols = 4, SetAutoSizeAtLayout = true };
            geometryPreferenceGroup.Add(endPoint);
            var endPt = new RadioButtonViewSpec() { Name = "Use End Points" };
            endPoint.Add(endPt);
            guiAid.UpdateViewSpecForPath("Use End Points", endPt, context);
            var size = new RadioButtonViewSpec() { Name = "Use Size" };
            endPoint.Add(size);
            guiAid.UpdateViewSpecForPath("Use Size", size, context);

            // End point fields get their own group so they can be laid out apart from the start
            // point fields.
            var endPointGroup = new LineGroupViewSpec() { Name = "End Point Group", Label = "", ShowBorder = false };
            guiAid.UpdateContainerViewSpec(endPointGroup, context);
            masterviewspec.Add(endPointGroup);
            guiAid.GetViewSpecForPath("End Point X", endPointGroup, true, context);
            guiAid.GetViewSpecForPath("End Point Z", endPointGroup, true, context);
            guiAid.GetViewSpecForPath("End Point Y", endPointGroup, true, context);
            // This group collects the rotation inputs: the start/end point radio buttons, the axis
            // choice, the angle field and the Rotate button.
            var rotationGroupNumber = new LineGroupViewSpec() { Name = "RotationAngleGroupNumber", Label = "Rotation Inputs", ShowBorder = true, MaximumLabelWidth = 150, LeftMargin = 5, BottomMargin = 5, TopMargin = 5, RightMargin = 5, LeftPadding = 5, TopPadding = 5, BottomPadding = 5, RightPadding = 10 };


            var chooseStartPoints = new RadioButtonViewSpec() { Name = "Choose Start Points"};
            rotationGroupNumber.Add(chooseStartPoints);
            guiAid.UpdateViewSpecForPath("Choose Start Points", chooseStartPoints, context);

            var chooseEndPoints = new RadioButtonViewSpec() { Name = "Choose End Points" };
            rotationGroupNumber.Add(chooseEndPoints);
            guiAid.UpdateViewSpecForPath("Choose End Points", chooseEndPoints, context);

            var choiceSelectAxis= new ChoiceViewSpec() { Name = "Select Axis", Choices = "X-Axis,Y-Axis,Z-Axis", ChoiceLabels = "X-Axis, Y-Axis,Z-Axis", AvailableChoices = "Edge1,Edge2,Edge3,Edge4" };
            guiAid.UpdateViewSpecForPath("Select Axis", choiceSelectAxis, context);
                      
            // The axis value is set to "X-Axis" only after its view spec has been registered for
            // the path.
            EditorAid.Data(guiAid, "Select Axis", context).Value = "X-Axis";
            rotationGroupNumber.Add(choiceSelectAxis);

            // The angle starts at 0.0. It is put into temp storage before its view spec is
            // requested, so the path resolves.
            var rotationAngle = new DoubleComm(0.0) { Name = "Rotation Angle2" };
            rotationAngle.Value = 0.0;
            guiAid.AddToTemp(rotationAngle, context);
            guiAid.GetViewSpecForPath("Rotation Angle2",rotationGroupNumber, true, context);
            var button = new ButtonViewSpec() { Name = "Rotate Angle Button", Label = "Rotate", Width = 100, Enabled = true };
            guiAid.UpdateViewSpecForPath("Rotate Angle Button", button, context);
            rotationGroupNumber.Add(button);
            HorizontalLayoutViewSpec rotateButtons = new HorizontalLayoutViewSpec() { Name = "Rotate Buttons" };
            masterviewspec.Add(rotateButtons);
            //building spec for rotation angle
            var rotate90Button = new ButtonViewSpec() { Name = "Rotate", Label = "Rotate 90", Width = 110 };
            guiAid.UpdateViewSpecForPath("Rotate", rotate90Button, context);
            rotateButtons.Add(rotate90Button);
            // The Rotate 90 button is built and placed in its layout but hidden.
            rotate90Button.Visible = false;
            // The second tab holds the air-flow inputs, inside its own vertical layout and line
            // group.
            var airFlowTab = new EditorGroupViewSpec() { Name = "Air Flow", Label = "Air Flow", ScrollType = ScrollTypes.Both };
            targetDyn.Add(airFlowTab);
            guiAid.UpdateContainerViewSpec(airFlowTab, context);
            var airFlowVertLayout = new VerticalLayoutViewSpec() { Name = "GeometryVertLayout", LeftMargin = 5, BottomMargin = 5, TopMargin = 5, RightMargin = 5, LeftPadding = 5, TopPadding = 5, BottomPadding = 5, RightPadding=20};
            guiAid.UpdateContainerViewSpec(airFlowVertLayout, context);
            airFlowTab.Add(airFlowVertLayout);
            var airFlowGroup = new LineGroupViewSpec() { Name = "AirFlowLayout", Label = "", ShowBorder = false, LeftMargin = 5, BottomMargin = 5, TopMargin = 5, RightMargin = 5, LeftPadding = 5, TopPadding = 5, BottomPadding = 5, RightPadding=10};
            airFlowVertLayout.Add(airFlowGroup);
            // Allow Flow is placed above Percent Open Area, matching the call order.
            guiAid.GetViewSpecForPath("Allow Flow", airFlowGroup, true, context);
            guiAid.GetViewSpecForPath("Percent Open Area", airFlowGroup, true, context);
            // The color group is added to the Geometry tab's vertical layout, not to the Air Flow
            // tab.
            var colorGroup = new LineGroupViewSpec() { Name = "ColorGroup", Label = "", ShowBorder = false };
            masterviewspec.Add(colorGroup);
            guiAid.GetViewSpecForPath("Color", colorGroup, true, context);
            // The beta flag is read from the application's Preferences object under
            // "Advanced/Beta".
            bool isBetaMode = ((IPreferencesComm)context.CurrentApplication["Preferences"]).GetPreferenceAsBool("Advanced/Beta", "Beta Mode", context);
            var advanced = new EditorGroupViewSpec() { Name = "Advanced", Label = "Advanced", ScrollType = ScrollTypes.Both };
            // The Advanced tab and its contents are always built, but the tab is attached to the
            // target only when beta mode is on.
            if (isBetaMode)
            {
                targetDyn.Add(advanced);
            }
            guiAid.UpdateContainerViewSpec(advanced, context);
            var advVertLayout = new VerticalLayoutViewSpec() { Name = "AdvancedVertLayout", Dock = AlignmentTypes.DockTop };
            advanced.Add(advVertLayout);
            guiAid.UpdateContainerViewSpec(advVertLayout, context);
            // EditorSnap fills the Advanced layout, using the same length units as the geometry
            // fields.
            EditorSnap.Build(guiAid, advVertLayout,units, context);

            // The library view is the last item added to the target, after the Geometry, Air Flow
            // and Advanced tabs.
            var libraryView = new EditorLibraryViewSpec();
            targetDyn.Add(libraryView);

            var analyzer = new EditorAnalyzerViewSpec();
            // The analyzer is handed to the aid along with the target for setup, instead of being
            // added directly with Add.
            guiAid.InitializeAnalyzer(analyzer, targetDyn, context);
        }


    }
}
