/*
 * Builds and drives the "Snapping" panel for a geometry object, and turns the chosen mode back
 * into the object's two snap flags. Build must run first: it creates the temp mode value, the
 * choice and the named sub-groups that Refresh and Apply later look up by name. Refresh maps the
 * object's flags to a mode string and collects step sizes, grid start and any parent start.
 * SnapPlan.Describe turns these into a view that fills the notes and decides which sub-groups are
 * visible. Apply reads the temp mode back through SnapPlan.Flags and writes the flags only when
 * they change.
 */
using System;
using System.Globalization;
using System.Linq;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Graphics.Geometry;

namespace Welvoro.CoolSim.Scripts
{
    /// <summary>The "Snap to" group's extra behaviour: when it snaps, and to what.</summary>
    internal static class EditorSnap
    {
        /// <summary>
        /// One key shared by the label, the temp value, the choice view and the data set in
        /// Refresh, so all four stay tied to the same path.
        /// </summary>
        private const string ModeName = "SnapMode";

        /// <summary>
        /// Builds the "Snapping" group: the mode choice, the Options note, the own-grid steps
        /// in their own group, the grid start fields, and last the drifted-here warning.
        /// </summary>
        public static void Build(IGuiSetupAid aid, IViewSpec snapParent, string lunits, ICommContext context)
        {
            aid.AddLabel(ModeName, "Snap to");
            foreach (string axis in SnapPlan.Axes)
            {
                // Labels are registered under the same per-axis paths that the step and start
                // fields use further down.
                aid.AddLabel("SnapSegmentSize." + axis, "Step along " + axis);
                aid.AddLabel("SnapStartOffset." + axis, "Grid starts at " + axis);
            }
            // Apply checks for and reads this temp string, so Apply has nothing to write until
            // this has run.
            aid.AddToTemp(new Welvoro.Comm.Atoms.StringComm { Name = ModeName }, context);
            var group = new LineGroupViewSpec { Name = "SnapGroup", Label = "Snapping", ShowBorder = true };
            snapParent.Add(group);
            aid.UpdateContainerViewSpec(group, context);
            // The choice values "Options", "Own" and "Off" are the strings Refresh produces and
            // Apply parses. The labels follow the same order.
            var mode = new ChoiceViewSpec
            {
                Name = ModeName,
                Choices = "Options,Own,Off",
                ChoiceLabels = "The grid set in Options,A grid of its own,Nothing (place it freely)"
            };
            aid.UpdateViewSpecForPath(ModeName, mode, context);
            group.Add(mode);

            // Each sub-group holds a single note or one set of fields, so Refresh can show or hide
            // it as a whole.
            var preferences = new LineGroupViewSpec { Name = "SnapGroupPreferences", Label = "", ShowBorder = false };
            group.Add(preferences);
            aid.UpdateContainerViewSpec(preferences, context);
            preferences.Add(new NoteViewSpec { Name = "SnapOptionsNote", Kind = "Info" });

            var local = new LineGroupViewSpec { Name = "SnapGroupLocal", Label = "", ShowBorder = false };
            group.Add(local);
            aid.UpdateContainerViewSpec(local, context);
            local.Add(new NoteViewSpec { Name = "SnapOwnNote", Kind = "Info" });
            foreach (string axis in SnapPlan.Axes)
                aid.GetViewSpecForPath("SnapSegmentSize." + axis, local, true, context);

            var start = new LineGroupViewSpec { Name = "SnapGroupStart", Label = "", ShowBorder = false };
            group.Add(start);
            aid.UpdateContainerViewSpec(start, context);
            foreach (string axis in SnapPlan.Axes)
                aid.GetViewSpecForPath("SnapStartOffset." + axis, start, true, context);

            var drift = new LineGroupViewSpec { Name = "SnapGroupDrift", Label = "", ShowBorder = false };
            group.Add(drift);
            aid.UpdateContainerViewSpec(drift, context);
            drift.Add(new NoteViewSpec { Name = "SnapDriftNote", Kind = "Warning" });
        }

        /// <summary>Pictures the captured object's current snap policy.</summary>
        public static void Refresh(IGuiSetupAid aid, GeometryComm gomObj, ICommContext context)
        {
            string mode = SnapPlan.Mode(gomObj.UsePreferencesForSnap, gomObj.IsAutoSnap);
            aid.SetData(ModeName, mode, context);
            aid.GetCachedViewSpec(ModeName, context).RefreshValues(context, true);

            var preferences = gomObj.GetSnapPreferencesValues(context);   // (grid on, its step)
            // In "Options" mode the step comes from the preferences grid. In "Own" and "Off" it
            // comes from the object's own step.
            double[] looseSize =
                mode == "Options"
                ? new[] { preferences.Second.First.First, preferences.Second.First.Second, preferences.Second.First.Third }
                : new[] { gomObj.SnapSegmentSize.X.Value, gomObj.SnapSegmentSize.Y.Value, gomObj.SnapSegmentSize.Z.Value };
            // The grid start always comes from the object itself, whatever the mode.
            double[] looseStart = { gomObj.SnapStartOffset.X.Value, gomObj.SnapStartOffset.Y.Value, gomObj.SnapStartOffset.Z.Value };

            // If the object adds its parent's grid start to its own, the parent's start is
            // handed along too.
            double[] parentOffset = { 0, 0, 0 };
            // If the flag is set but no parent is found, the offsets stay zero and a null name is
            // passed.
            var parent = gomObj.AddParentToSnapOffset ? gomObj.GetGeometryParent(context) : null;
            if (parent != null)
                parentOffset = new[] { parent.SnapStartOffset.X.Value, parent.SnapStartOffset.Y.Value, parent.SnapStartOffset.Z.Value };

            // Every length in the notes is converted to this preferred unit through the length
            // helper.
            string lunits = context.CurrentMainApplication.GetPreferredUnitsForQuantity("Length", context);
            SnapPlan.View view = SnapPlan.Describe(
                mode, preferences.First, looseSize, looseStart, parentOffset,
                parent != null ? parent.Name : null, v => length(v, lunits));

            // When there is no heading, the notes keep their previous text. ShowOptionsNote picks
            // which of the two info notes receives it.
            if (view.Heading != null)
                setNote(aid, view.ShowOptionsNote ? "SnapGroupPreferences" : "SnapGroupLocal", "Info", view.Heading, view.Detail, context);
            if (view.DriftHeading != null)
                setNote(aid, "SnapGroupDrift", "Warning", view.DriftHeading, view.DriftDetail, context);

            // Whole groups shown or hidden, so only the parts that apply are shown.
            aid.GetContainerViewSpec("SnapGroupPreferences", context).Visible = view.ShowOptionsNote;
            aid.GetContainerViewSpec("SnapGroupLocal", context).Visible = view.ShowSteps;
            aid.GetContainerViewSpec("SnapGroupStart", context).Visible = view.ShowStart;
            aid.GetContainerViewSpec("SnapGroupDrift", context).Visible = view.DriftHeading != null;
            // Resets the outer group after the visibility changes so the layout follows them.
            aid.GetContainerViewSpec("SnapGroup", context).MinimalReset(context, true);
        }

        /// <summary>Writes the temp mode into the captured object.</summary>
        public static void Apply(IGuiSetupAid aid, GeometryComm gomObj, ICommContext context)
        {
            // There is no temp value when Build has not created it, and then nothing is written.
            if (!aid.HasTemp(ModeName, context))
                return;
            bool own, off;
            // When Flags does not accept the mode string, the object is left untouched.
            if (!SnapPlan.Flags(EditorAid.Temp(aid, ModeName, context).Value as string, gomObj.IsAutoSnap, out own, out off))
                return;
            // Skipping the unchanged case avoids asking for a refresh.
            if (gomObj.UsePreferencesForSnap == own && gomObj.IsAutoSnap == off)
                return;

            gomObj.UsePreferencesForSnap = own;
            gomObj.IsAutoSnap = off;
            // This is set only after a flag has actually changed.
            aid.ScriptRequestsRefreshFromCopy = true;
        }

        private static void setNote(IGuiSetupAid aid, string group, string kind, string heading, string label, ICommContext context)
        {
            // Only the first note directly in the named group is updated. A group without a note
            // is ignored.
            var note = aid.GetContainerViewSpec(group, context).OfType<NoteViewSpec>().FirstOrDefault();
            if (note == null)
                return;
            note.Kind = kind;
            note.Heading = heading;
            note.Label = label;
            // There may be no control proxy yet, in which case only the spec is updated.
            note.ControlProxy?.Refresh();
        }

        private static string length(double meters, string lunits)
        {
            // Converts from the base unit of Length to lunits before formatting.
            double value = UnitsManager.Instance.ConvertDouble(meters, "Length", UnitsManager.Instance.GetQuantityBaseUnits("Length"), lunits);
            // Formats with up to four decimals, so 1.23456 becomes "1.2346". For example, with
            // lunits "mm", -12.5 becomes "−12.5 mm".
            string text = value.ToString("0.####", CultureInfo.CurrentCulture);
            // Negative values get a typographic minus sign.
            return (value < 0 ? text.Replace("-", "−") : text) + " " + lunits;
        }
    }
}
