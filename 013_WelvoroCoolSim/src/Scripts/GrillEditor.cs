/*
 * Builds the property editor for a grill object when an editor view is being constructed. CanRun
 * allows the script only for the "BuildSpec" rule action on an EditorViewSpec target. DoWork takes
 * the setup aid from the target and stops unless its front copy is a Grill. It then relabels
 * fields, registers temporary length fields and boolean flags, and lays out a scrollable Geometry
 * group with choice views, mode radio buttons and input groups. It adds an Advanced group only in
 * beta mode, and finally initializes an analyzer. The temporary fields and flags are registered
 * before any view refers to their paths.
 */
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
    [CompiledScript("GrillEditor")]
    public class GrillEditor : CompiledScriptEntry
    {
        /// <summary>
        /// Both checks must pass for the script to run. Once the first check disables it, the
        /// &amp;&amp; short-circuit skips the second check, so the target's type is only examined
        /// when the rule action is "BuildSpec".
        /// </summary>
        public override bool CanRun(ICommContext context)
        {
            bool blnIsDisabled = false;

            //Editor must be from a context menu
            // it will not work from the toolbar
            var ruleAction = context.GetDataItem("RuleAction");
            // The static object.Equals compares by value, so a string data item equal to
            // "BuildSpec" matches. A missing (null) item returns false and disables the script.
            if (!Equals(ruleAction, "BuildSpec"))
            {
                blnIsDisabled = true;
            }

            var target = context.GetObject("Target");
            if (!blnIsDisabled && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))
            {
                blnIsDisabled = true;
            }

            return !blnIsDisabled;
        }

        public override void DoWork(ICommContext context)
        {
            // Both locals are dynamic, so IsRunningInAdminMode, the "Preferences" indexer and
            // target.Add are resolved only at run time.
            dynamic app = context.CurrentApplication;
            dynamic target = context.GetObject("Target");

            IGuiSetupAid aidInfo = (IGuiSetupAid)target.GetGuiAid();
            var frontCopy = aidInfo.GetFrontCopy(context);

            // For any front copy other than a Grill, the editor is left exactly as it was.
            if (!CommFactory.IsOfType(frontCopy.GetType(), "Grill")) { return; }

            bool isAdminMode = app.IsRunningInAdminMode(context);

            // AddLabel maps a data path to display text, so the "Size.X" path is shown as "Length
            // (X)".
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

            // The units are read from the Size.X data. The point fields below and the snap editor
            // then use the same units as the size inputs.
            string preferredUnits = EditorAid.Data(aidInfo, "Size.X", context).PreferredUnits;

            var pointFields = new[] {
                    "Start Point X",
                    "Start Point Y",
                    "Start Point Z",

                    "End Point X",
                    "End Point Y",
                    "End Point Z" 

                                };
            // Each point name becomes a temporary DoubleComm with quantity "Length", so start and
            // end coordinates are entered in the same units as the size.
            foreach(var fieldName in pointFields)
            {
                var field = new DoubleComm();
                field.Name = fieldName;
                field.Quantity = "Length";
                field.PreferredUnits = preferredUnits;
                aidInfo.AddToTemp(field, context);
            }

            // These flags start false. "Use End Points" alone starts true, so end-point entry is
            // the initially selected mode rather than size entry.
            var falseFlags = new[]
            {
                "Use Size",
                "RefreshAll",
                "DoRepair",
                "GrilleLocationHasChanged",
                "GrillePlaneHasChanged"
            };
            foreach (var flagName in falseFlags)
            {
                var flag = new BoolComm(false);
                flag.Name = flagName;
                aidInfo.AddToTemp(flag, context);
            }
            var trueFlags = new[]
            {
                "Use End Points",
            };
            foreach (var flagName in trueFlags)
            {
                var flag = new BoolComm(true);
                flag.Name = flagName;
                aidInfo.AddToTemp(flag, context);
            }
   
            // Make more of editor scrollable
            EditorGroupViewSpec geometryGroup = new EditorGroupViewSpec();
            geometryGroup.Name = "Geometry";
            geometryGroup.Label = "Geometry";
            geometryGroup.ScrollType = ScrollTypes.Vertical;
            // The Geometry group is attached to the target before UpdateContainerViewSpec writes
            // its contents.
            target.Add(geometryGroup);

            // set it up, then tell it to write the conents into the commBase
            aidInfo.UpdateContainerViewSpec(geometryGroup, context);

            VerticalLayoutViewSpec myVert = new VerticalLayoutViewSpec();

            myVert.Dock = AlignmentTypes.DockFill;
            myVert.Name = "GeneralVertLayout";
            geometryGroup.Add(myVert);

            //Grille location and Plane choice view
            ChoiceViewSpec grilleLocationChoice = new ChoiceViewSpec();
            grilleLocationChoice.Name = "Grille Location";
            // Choices and ChoiceLabels are parallel comma lists matched by position, so the value
            // "PosXWall" is shown as "East Wall (+X)".
            grilleLocationChoice.Choices = "Ceiling,PosXWall,PosZWall,NegXWall,NegZWall,Custom";
            grilleLocationChoice.ChoiceLabels = "Ceiling,East Wall (+X),South Wall (+Z),West Wall (-X),North Wall (-Z),Custom";
            // The location choice is editable only in admin mode. The plane choice below has no
            // such restriction.
            grilleLocationChoice.Enabled = isAdminMode;
            aidInfo.UpdateViewSpecForPath("GrilleLocation", grilleLocationChoice, context);

            ChoiceViewSpec grillePlaneChoice = new ChoiceViewSpec();
            grillePlaneChoice.Name = "Grille Plane";
            grillePlaneChoice.Choices = "XY,XZ,YZ";
            grillePlaneChoice.ChoiceLabels = "X-Y,X-Z,Y-Z";
            grillePlaneChoice.AvailableChoices = "XY,XZ,YZ";
            aidInfo.UpdateViewSpecForPath("GrillePlane", grillePlaneChoice, context);
            

            var startPointGroup = new LineGroupViewSpec();
            startPointGroup.Name = "Group2";
            startPointGroup.Label = "";
            startPointGroup.ShowBorder = false;
            myVert.Add(startPointGroup);

            // Only the X and Z views of the start point, size and end point are placed in the
            // layout. The Y fields get labels and temporary values but no view here.
            aidInfo.GetViewSpecForPath("Percent Open Area", startPointGroup, true, context);

            aidInfo.GetViewSpecForPath("Start Point X", startPointGroup, true, context);
            aidInfo.GetViewSpecForPath("Start Point Z", startPointGroup, true, context);

            var endPointHorizLayout = new HorizontalLayoutViewSpec();
            endPointHorizLayout.Name = "EndPointHorizLayout";
            endPointHorizLayout.Width = -1;
            // Four columns are set for the row that holds the two mode radio buttons.
            endPointHorizLayout.NumCols = 4;
            endPointHorizLayout.SetAutoSizeAtLayout = true;
            myVert.Add(endPointHorizLayout);

            // Each radio button is bound to its matching temporary flag, "Use End Points" or "Use
            // Size", through UpdateViewSpecForPath.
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
            var useSizeGroup = new LineGroupViewSpec();
            useSizeGroup.Name = "Use Size Input";
            useSizeGroup.Label = "";
            useSizeGroup.ShowBorder = false;
            myVert.Add(useSizeGroup);
            // The size and end input groups are registered with UpdateContainerViewSpec. The
            // start-point and color groups are not.
            aidInfo.UpdateContainerViewSpec(useSizeGroup, context);

            aidInfo.GetViewSpecForPath("Size.X", useSizeGroup, true, context);
            aidInfo.GetViewSpecForPath("Size.Z", useSizeGroup, true, context);

            //Use End Inputs
            var useEndGroup = new LineGroupViewSpec();
            useEndGroup.Name = "Use End Input";
            useEndGroup.Label = "";
            useEndGroup.ShowBorder = false;
            myVert.Add(useEndGroup);
            aidInfo.UpdateContainerViewSpec(useEndGroup, context);

            aidInfo.GetViewSpecForPath("End Point X", useEndGroup, true, context);
            aidInfo.GetViewSpecForPath("End Point Z", useEndGroup, true, context);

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

            // The Advanced group and its contents are still built and registered in every case.
            // Only attaching the group to the target depends on beta mode.
            if (blnIsBetaMode) { target.Add(advancedGroup); }
            // set it up, then tell it to write the conents into the commBase
            aidInfo.UpdateContainerViewSpec(advancedGroup, context);

            VerticalLayoutViewSpec advancedVert = new VerticalLayoutViewSpec();

            advancedVert.AutoScroll = true;

            advancedVert.Name = "AdvancedVertLayout";
            advancedVert.Height = -1;
            advancedGroup.Add(advancedVert);

            aidInfo.UpdateContainerViewSpec(advancedVert, context);

            // The snap editor is built inside the advanced layout with the same preferred units as
            // the geometry fields.
            EditorSnap.Build(aidInfo, advancedVert, preferredUnits, context);
            EditorAnalyzerViewSpec analyzerVS = new EditorAnalyzerViewSpec();

            // The analyzer is initialized last, against the target, after every group has been
            // added.
            aidInfo.InitializeAnalyzer(analyzerVS, target, context);
        }
    }
}
