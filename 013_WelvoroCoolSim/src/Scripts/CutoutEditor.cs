using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
    [CompiledScript("CutoutEditor")]
    public class CutoutEditor : CompiledScriptEntry
    {
        public override bool CanRun(ICommContext context)
        {
            bool ret = false;

            dynamic action = context.GetDataItem("RuleAction");
            // Any action other than "BuildSpec" sets ret, which makes CanRun return false; the
            // script only runs while a spec is being built.
            if (!Equals(action, "BuildSpec"))
            {
                ret = true;
            }

            dynamic target = context.GetObject("Target");
            // Checked only when the action matched, so the target type is read only for
            // "BuildSpec" requests; a target that is not an EditorViewSpec also rejects the run.
            if (!ret && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))
            {
                ret = true;
            }

            // ret marks a reason to skip, so the result is its negation.
            return (!ret);
        }

        public override void DoWork(ICommContext context)
        {
            // Take the front copy from the puppet. This basically return a clone of the component you are working on. You can copy, create, modify, clone or destroy the front copy as you wish
            dynamic target = context.GetObject("Target");
            IGuiSetupAid parent = target.GetGuiAid();
            dynamic front = parent.GetFrontCopy(context);

            // Nothing to do unless the front copy is a cutout
            if (!CommFactory.IsOfType(front.GetType(), "Cutout")) return;

            // Add the textual label to the labels table. The purpose is to help in the translation to other languages
            parent.AddLabel("Start Point X", "Start (X)");
            parent.AddLabel("Start Point Z", "Start (Z)");
            parent.AddLabel("Size X", "Length (X)");
            parent.AddLabel("Size Z", "Length (Z)");
            parent.AddLabel("Percent Open Area", "% Open Area");
            parent.AddLabel("Color", "Color");

            // Create the length quantities dependant on user preferences
            string lengthPreferredUnits = EditorAid.Data(parent, "Size.X", context).PreferredUnits;

            // Each field shows in the unit kept on the value it stands for (the apply keeps it there).
            var lengthPaths = new System.Collections.Generic.Dictionary<string, string> {
                {"Start Point X", "Transform.Translation.X"}, {"Start Point Z", "Transform.Translation.Z"}, {"Size X", "Size.X"}, {"Size Z", "Size.Z"}};
            foreach (var item in lengthPaths)
            {
                parent.AddToTemp(new DoubleComm
                {
                    Name = item.Key,
                    Quantity = "Length",
                    PreferredUnits = EditorAid.Data(parent, item.Value, context).PreferredUnits
                },context);
            }

            EditorGroupViewSpec geometryGroup = new EditorGroupViewSpec()
            {
                Name = "Geometry",
                Label = "Geometry"
            };
            target.Add(geometryGroup);
            parent.UpdateContainerViewSpec(geometryGroup,context );


            VerticalLayoutViewSpec generalVertLayout = new VerticalLayoutViewSpec
            {
                Name = "GeneralVertLayout",
                Dock = AlignmentTypes.DockFill, LeftMargin = 5, BottomMargin = 5, TopMargin = 5, RightMargin = 5, LeftPadding = 5, TopPadding = 5, BottomPadding = 5, RightPadding = 5
            };
            geometryGroup.Add(generalVertLayout);

            LineGroupViewSpec group1 = new LineGroupViewSpec{Name = "Group1", Label = "", ShowBorder = false};
            generalVertLayout.Add(group1);

            // Open area is placed first on the line, ahead of the four length fields; the calls
            // run in display order.
            parent.GetViewSpecForPath("Percent Open Area", group1, true,context);
            parent.GetViewSpecForPath("Start Point X", group1, true,context);
            parent.GetViewSpecForPath("Start Point Z", group1, true,context);
            parent.GetViewSpecForPath("Size X", group1, true,context);
            parent.GetViewSpecForPath("Size Z", group1, true,context);

            LineGroupViewSpec colorGroup = new LineGroupViewSpec{Name = "ColorGroup", Label = "", ShowBorder = false};
            generalVertLayout.Add(colorGroup);

            parent.GetViewSpecForPath("Color", colorGroup, true,context);

            //Add the advanced properties group
            bool showAdvanced = ((IPreferencesComm)context.CurrentApplication["Preferences"]).GetPreferenceAsBool("Advanced/Beta", "Beta Mode", context);
            EditorGroupViewSpec advancedGroup = new EditorGroupViewSpec()
            {
                Name = "Advanced",
                Label = "Advanced"
            };
            // The group is always built and filled, but it is only attached to the form in beta
            // mode, so the snap controls stay hidden otherwise.
            if (showAdvanced)
            {
                target.Add(advancedGroup);
            }
            // Runs even when the group is not shown, so the snap section below always has an
            // updated container to build into.
            parent.UpdateContainerViewSpec(advancedGroup,context);

            VerticalLayoutViewSpec advancedVertLayout = new VerticalLayoutViewSpec
            {
                Name = "AdvancedVertLayout"
            };
            advancedGroup.Add(advancedVertLayout);
            parent.UpdateContainerViewSpec(advancedVertLayout,context);

            //Add the Snap commands
            EditorSnap.Build(parent,advancedVertLayout,lengthPreferredUnits, context);


            //Finally bring the analyzer onto the form
            EditorAnalyzerViewSpec analyzer = new EditorAnalyzerViewSpec();
            // Done last so the analyzer is set up after every group has been added to the target.
            parent.InitializeAnalyzer(analyzer,target,context);
        }
    }
}
