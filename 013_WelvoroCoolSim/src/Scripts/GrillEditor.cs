using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using System.Windows.Forms;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.CoolSim.Scripts
{
    /// <summary>
    /// Registered under the name "GrillEditor"; it only adds view specs to an editor that is
    /// already being built.
    /// </summary>
    [CompiledScript("GrillEditor")]
    public class GrillEditor : CompiledScriptEntry
    {
        /// <summary>
        /// Runs only for a "BuildSpec" rule action whose target is an editor view spec, so it
        /// cannot be started from the toolbar.
        /// </summary>
        public override bool CanRun(ICommContext context)
        {
            bool blnIsDisabled = false;

            //Editor must be from a context menu
            // it will not work from the toolbar
            var objEventObject = context.GetDataItem("RuleAction");
            if (!Equals(objEventObject, "BuildSpec"))
            {
                blnIsDisabled = true;
            }

            // The target is fetched even when the action test has already failed; the type check
            // is skipped in that case.
            var tCommBase = context.GetObject("Target");
            if (!blnIsDisabled && !CommFactory.IsOfType(tCommBase.GetType(), "EditorViewSpec"))
            {
                blnIsDisabled = true;
            }

            return !blnIsDisabled;
        }

        public override void DoWork(ICommContext context)
        {
            dynamic app = context.CurrentApplication;
            dynamic tCommBase = context.GetObject("Target");

            IGuiSetupAid aidInfo = (IGuiSetupAid)tCommBase.GetGuiAid();
            var commBase = aidInfo.GetFrontCopy(context);

            // Only grills get these controls; for any other front copy the editor is left
            // untouched.
            if (!CommFactory.IsOfType(commBase.GetType(), "Grill")) { return; }

            bool disableGeom = app.IsRunningInAdminMode(context);

            aidInfo.AddLabel("Start Point X", "Start (X)");
            aidInfo.AddLabel("Start Point Y", "Start (Y)");
            aidInfo.AddLabel("Start Point Z", "Start (Z)");

            aidInfo.AddLabel("Size.X", "Length (X)");
            aidInfo.AddLabel("Size.Y", "Length (Y)");
            aidInfo.AddLabel("Size.Z", "Length (Z)");

            aidInfo.AddLabel("Percent Open Area", "% Open Area");
            aidInfo.AddLabel("GrilleLocation", "Location");
            aidInfo.AddLabel("GrillePlane", "Plane");

            aidInfo.AddLabel("Color", "Color");

            aidInfo.AddLabel("End Point X", "End (X)");
            aidInfo.AddLabel("End Point Z", "End (Z)");
            aidInfo.AddLabel("End Point Y", "End (Y)");
            aidInfo.AddLabel("Use End Points", "Use End Points");
            aidInfo.AddLabel("Use Size", "Use Size");

            // All the start and end point fields borrow the preferred units of Size.X, so they
            // display in the same length units as the size inputs.
            string preferredUnits = EditorAid.Data(aidInfo, "Size.X", context).PreferredUnits;

            var magArray = new[] {
                    "Start Point X",
                    "Start Point Y",
                    "Start Point Z",

                    "End Point X",
                    "End Point Y",
                    "End Point Z" 

                                };
            // Scratch length values for the six point fields, added through AddToTemp, with the
            // quantity fixed as "Length".
            foreach(var mag in magArray)
            {
                var var = new DoubleComm();
                var.Name = mag;
                var.Quantity = "Length";
                var.PreferredUnits = preferredUnits;
                aidInfo.AddToTemp(var, context);
            }

            // These flags all start false, which leaves size mode off and no pending refresh,
            // repair or location/plane change when the editor opens.
            var falseFlags = new[]
            {
                "Use Size",
                "RefreshAll",
                "DoRepair",
                "GrilleLocationHasChanged",
                "GrillePlaneHasChanged"
            };
            foreach (var mag in falseFlags)
            {
                var var = new BoolComm(false);
                var.Name = mag;
                aidInfo.AddToTemp(var, context);
            }
            // "Use End Points" starts true, so the end point inputs are the active choice on first
            // display rather than the size inputs.
            var trueFlags = new[]
            {
                "Use End Points",
            };
            foreach (var mag in trueFlags)
            {
                var var = new BoolComm(true);
                var.Name = mag;
                aidInfo.AddToTemp(var, context);
            }
   
            // Make more of editor scrollable
            EditorGroupViewSpec myGroup = new EditorGroupViewSpec();
            // This group holds the whole geometry section and scrolls vertically, so long content
            // stays reachable.
            myGroup.Name = "Geometry";
            myGroup.Label = "Geometry";
            myGroup.ScrollType = ScrollTypes.Vertical;
            // The group is added to the target before UpdateContainerViewSpec, which then writes
            // its contents into the editor.
            tCommBase.Add(myGroup);

            // set it up, then tell it to write the conents into the commBase
            aidInfo.UpdateContainerViewSpec(myGroup, context);

            VerticalLayoutViewSpec myVert = new VerticalLayoutViewSpec();

            myVert.Dock = AlignmentTypes.DockFill;
            myVert.Name = "GeneralVertLayout";
            myGroup.Add(myVert);

            //Grille location and Plane choice view
            var checkDisable = disableGeom;
            ChoiceViewSpec gridLocVs = new ChoiceViewSpec();
            gridLocVs.Name = "Grille Location";
            // Choices and ChoiceLabels are matched by position; both lists hold six entries and
            // must keep the same order.
            gridLocVs.Choices = "Ceiling,PosXWall,PosZWall,NegXWall,NegZWall,Custom";
            gridLocVs.ChoiceLabels = "Ceiling,East Wall (+X),South Wall (+Z),West Wall (-X),North Wall (-Z),Custom";
            // The location choice is enabled only while the application runs in admin mode.
            gridLocVs.Enabled = checkDisable;
            aidInfo.UpdateViewSpecForPath("GrilleLocation", gridLocVs, context);

            ChoiceViewSpec gridPlanelVs = new ChoiceViewSpec();
            gridPlanelVs.Name = "Grille Plane";
            // Choices, labels and available choices all list the same three planes in the same
            // order.
            gridPlanelVs.Choices = "XY,XZ,YZ";
            gridPlanelVs.ChoiceLabels = "X-Y,X-Z,Y-Z";
            gridPlanelVs.AvailableChoices = "XY,XZ,YZ";
            aidInfo.UpdateViewSpecForPath("GrillePlane", gridPlanelVs, context);
            

            var startPointGroup = new LineGroupViewSpec();
            startPointGroup.Name = "Group2";
            startPointGroup.Label = "";
            startPointGroup.ShowBorder = false;
            myVert.Add(startPointGroup);

            // Only the X and Z values are shown for start, end and size; no Y inputs are placed in
            // these groups.
            aidInfo.GetViewSpecForPath("Percent Open Area", startPointGroup, true, context);

            aidInfo.GetViewSpecForPath("Start Point X", startPointGroup, true, context);
            aidInfo.GetViewSpecForPath("Start Point Z", startPointGroup, true, context);

            // A width of -1 with auto-size on lets this row size itself when it is laid out.
            var endPointHorizLayout = new HorizontalLayoutViewSpec();
            endPointHorizLayout.Name = "EndPointHorizLayout";
            endPointHorizLayout.Width = -1;
            endPointHorizLayout.NumCols = 4;
            endPointHorizLayout.SetAutoSizeAtLayout = true;
            myVert.Add(endPointHorizLayout);

            // The two radio buttons share one row and switch between end point input and size
            // input.
            var useEpRadioBtn = new RadioButtonViewSpec();
            useEpRadioBtn.Name = "Use End Points";
            endPointHorizLayout.Add(useEpRadioBtn);
            aidInfo.UpdateViewSpecForPath("Use End Points", useEpRadioBtn, context);

            //radio Button
            var useSizeRadioBtn = new RadioButtonViewSpec();
            useSizeRadioBtn.Name = "Use Size";
            endPointHorizLayout.Add(useSizeRadioBtn);
            aidInfo.UpdateViewSpecForPath("Use Size", useSizeRadioBtn, context);


            //Use Size Inputs
            var gr1l = new LineGroupViewSpec();
            gr1l.Name = "Use Size Input";
            gr1l.Label = "";
            gr1l.ShowBorder = false;
            myVert.Add(gr1l);
            // The size and end point groups are registered as containers before their fields are
            // added.
            aidInfo.UpdateContainerViewSpec(gr1l, context);

            aidInfo.GetViewSpecForPath("Size.X", gr1l, true, context);
            aidInfo.GetViewSpecForPath("Size.Z", gr1l, true, context);

            //Use End Inputs
            var gr1r = new LineGroupViewSpec();
            gr1r.Name = "Use End Input";
            gr1r.Label = "";
            gr1r.ShowBorder = false;
            myVert.Add(gr1r);
            aidInfo.UpdateContainerViewSpec(gr1r, context);

            aidInfo.GetViewSpecForPath("End Point X", gr1r, true, context);
            aidInfo.GetViewSpecForPath("End Point Z", gr1r, true, context);

            var colorGroup = new LineGroupViewSpec();
            colorGroup.Name = "ColorGroup";
            colorGroup.Label = "";
            colorGroup.ShowBorder = false;
            myVert.Add(colorGroup);

            aidInfo.GetViewSpecForPath("Color", colorGroup, true, context);


            //'show up extra editors if beta
            bool blnIsBetaMode = app["Preferences"].GetPreferenceAsBool("Advanced/Beta", "Beta Mode", context);

            // Make more of editor scrollable
            EditorGroupViewSpec advancedGroup = new EditorGroupViewSpec();
            advancedGroup.Name = "Advanced";
            advancedGroup.Label = "Advanced";
            advancedGroup.Visible = true;
            advancedGroup.ScrollType = ScrollTypes.Vertical;

            // The advanced group is always built, but it is attached to the target only in beta
            // mode.
            if (blnIsBetaMode) { tCommBase.Add(advancedGroup); }
            // set it up, then tell it to write the conents into the commBase
            aidInfo.UpdateContainerViewSpec(advancedGroup, context);

            VerticalLayoutViewSpec advancedVert = new VerticalLayoutViewSpec();

            advancedVert.AutoScroll = true;

            advancedVert.Name = "AdvancedVertLayout";
            advancedVert.Height = -1;
            advancedGroup.Add(advancedVert);

            aidInfo.UpdateContainerViewSpec(advancedVert, context);

            // The snap editors are placed in the advanced layout and use the same preferred units
            // as the geometry inputs.
            EditorSnap.Build(aidInfo, advancedVert, preferredUnits, context);
            EditorAnalyzerViewSpec analyzerVS = new EditorAnalyzerViewSpec();

            // The analyzer is set up last, once every group is in place.
            aidInfo.InitializeAnalyzer(analyzerVS, tCommBase, context);
        }
    }
}
