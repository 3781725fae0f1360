/*
 * Validation script for a baffle editor view. CanRun lets it act only on a ValidateValues rule
 * action whose Target is an EditorViewSpec, and DoWork then reacts to whichever named view
 * changed. DoWork reaches field values through the target's GUI aid and a front copy obtained from
 * that aid. Each recognised view name has its own branch, and most branches return straight away.
 * The two mode toggles keep the end point fields consistent with the start point, the size and the
 * baffle plane.
 */
using System;

namespace Welvoro.CoolSim.Scripts
{
    [Welvoro.Comm.Utils.CompiledScript("BaffleEditorValidate")]
    public class BaffleEditorValidate : Comm.Utils.CompiledScriptEntry
    {
        /// <summary>
        /// Returns true only when RuleAction equals "ValidateValues" and CommFactory.IsOfType
        /// reports the Target's type as an EditorViewSpec.
        /// </summary>
        public override bool CanRun(Comm.Context.ICommContext context)
        {
            // Starts out runnable, and each failed check sets cancel. Once cancel is set, the type
            // check below is skipped.
            bool cancel = false;

            // Cancel if this is not a ValidateValues call
            dynamic ruleAction = context.GetDataItem("RuleAction");
            if (!Equals(ruleAction, "ValidateValues"))
            {
                cancel = true;
            }

            // And only act on the specific cases
            dynamic dst = context.GetObject("Target");
            if (!cancel && !Comm.Base.CommFactory.IsOfType(dst.GetType(), "EditorViewSpec"))
            {
                cancel = true;
            }

            return (!cancel);
        }

        /// <summary>
        /// Dispatches on the Name of the ViewThatChanged object. When that object is null, the
        /// method ends without making any change.
        /// </summary>
        public override void DoWork(Comm.Context.ICommContext context)
        {
            // Get the current application
            dynamic app = context.CurrentApplication;
            dynamic mainApp = context.CurrentMainApplication;

            _ = app.Session.CurrentContext.CurrentRootDocument;

            // Get the aid object for backing data access
            dynamic dataObject = context.GetObject("Target");
            Comm.Gui.Interfaces.IGuiSetupAid aid = dataObject.GetGuiAid();
            context.GetObject("MainView");
            // backingCopy is the front copy from the aid. Later branches write UseEndPoints to it
            // or rotate it, and the rotation branches then set ScriptRequestsRefreshFromCopy.
            dynamic backingCopy = aid.GetFrontCopy(context);

            // Get the new view that changed - and then the spec name
            dynamic view = context.GetObject("ViewThatChanged");
            if (view != null)
            {
                dynamic viewName = view.Name;
                EditorAid.Data(aid, "Location", context);
                EditorAid.Data(aid, "Plane", context);

                // The Location and Plane lookups above run for every named view, but changes to
                // those two views stop here.
                if (Equals(viewName, "Plane") || Equals(viewName, "Location"))
                {
                    return;
                }

                if (Equals(viewName, "Rotate Angle Button"))
                {
                    // Change the rotation angle into radians
                    dynamic rotDeg = EditorAid.Temp(aid, "Rotation Angle2", context);
                    _ = rotDeg.Value;
                    // Multiplies degrees by pi/180. For example, 90 in Rotation Angle2 writes
                    // about 1.5708 to Transform.Angle.
                    dynamic angle = 0.017453292519943295D * rotDeg.Value;
                    dynamic rotationAngle = EditorAid.Data(aid, "Transform.Angle", context);
                    rotationAngle.Value = angle;

                    // Refresh local settings in backing copy
                    aid.ScriptRequestsRefreshFromCopy = true;

                    EditorAid.Data(aid, "Select Edge", context);
                    // This branch always ends by throwing MissingMemberException naming
                    // BaffleEdges. The angle and the refresh flag are set before the throw.
                    throw new MissingMemberException("BaffleEdges");
                }

                if (Equals(viewName, "Use End Points") || Equals(viewName, "Use Size"))
                {
                    // Cache all of the start and end points
                    dynamic startX = EditorAid.Temp(aid, "Start Point X", context);
                    dynamic startY = EditorAid.Temp(aid, "Start Point Y", context);
                    dynamic startZ = EditorAid.Temp(aid, "Start Point Z", context);

                    dynamic endX = EditorAid.Temp(aid, "End Point X", context);
                    dynamic endY = EditorAid.Temp(aid, "End Point Y", context);
                    dynamic endZ = EditorAid.Temp(aid, "End Point Z", context);

                    dynamic sizeX = EditorAid.Data(aid, "Size.X", context);
                    dynamic sizeY = EditorAid.Data(aid, "Size.Y", context);
                    dynamic sizeZ = EditorAid.Data(aid, "Size.Z", context);

                    EditorAid.Data(aid, "Transform.Translation.X", context);
                    EditorAid.Data(aid, "Transform.Translation.Y", context);
                    EditorAid.Data(aid, "Transform.Translation.Z", context);

                    _ = backingCopy.UseEndPoints;
                    dynamic useEndPointView = EditorAid.Temp(aid, "Use End Points", context);
                    // Each mode flag is kept in two places: the Value of the view from
                    // EditorAid.Temp and the Checked state of the cached view spec. Both branches
                    // below set them to match backingCopy.UseEndPoints.
                    dynamic useEndPointForCached = aid.GetCachedViewSpec("Use End Points", context);
                    dynamic useSizeView = EditorAid.Temp(aid, "Use Size", context);
                    dynamic useSizeForCached = aid.GetCachedViewSpec("Use Size", context);

                    // End points mode sets end = start + size, then pins the axis normal to the
                    // baffle plane to the start value. For example, start (1,2,3) with size
                    // (4,5,6) on plane XY gives end (5,7,3).
                    if (Equals(viewName, "Use End Points"))
                    {
                        backingCopy.UseEndPoints = true;
                        useEndPointView.Value = true;
                        useSizeView.Value = false;
                        useEndPointForCached.Checked = true;
                        useSizeForCached.Checked = false;

                        // End point add
                        endX.Value = startX.Value + sizeX.Value;
                        endY.Value = startY.Value + sizeY.Value;
                        endZ.Value = startZ.Value + sizeZ.Value;

                        // A Plane value other than YZ, XZ or XY leaves all three sums in place.
                        if (backingCopy.Plane == Welvoro.CoolSim.Comms.BafflePlane.YZ)
                        {
                            endX.Value = startX.Value;
                        }
                        else if (backingCopy.Plane == Welvoro.CoolSim.Comms.BafflePlane.XZ)
                        {
                            endY.Value = startY.Value;
                        }
                        else if (backingCopy.Plane == Welvoro.CoolSim.Comms.BafflePlane.XY)
                        {
                            endZ.Value = startZ.Value;
                        }
                    }
                    else if (Equals(viewName, "Use Size"))
                    {
                        // Size mode stores the size itself in the end point fields and zeroes the
                        // axis normal to the plane. For example, size (4,5,6) on plane YZ gives
                        // (0,5,6).
                        backingCopy.UseEndPoints = false;
                        useEndPointView.Value = false;
                        useSizeView.Value = true;
                        useEndPointForCached.Checked = false;
                        useSizeForCached.Checked = true;

                        // Size
                        endX.Value = sizeX.Value;
                        endY.Value = sizeY.Value;
                        endZ.Value = sizeZ.Value;

                        if (backingCopy.Plane == Welvoro.CoolSim.Comms.BafflePlane.YZ)
                        {
                            endX.Value = 0;
                        }
                        else if (backingCopy.Plane == Welvoro.CoolSim.Comms.BafflePlane.XZ)
                        {
                            endY.Value = 0;
                        }
                        else if (backingCopy.Plane == Welvoro.CoolSim.Comms.BafflePlane.XY)
                        {
                            endZ.Value = 0;
                        }
                    }

                    // Both modes finish by refreshing the three cached End Point specs, so the
                    // rewritten values are shown.
                    dynamic endPointXSpec = aid.GetCachedViewSpec("End Point X", context);
                    dynamic endPointYSpec = aid.GetCachedViewSpec("End Point Y", context);
                    dynamic endPointZSpec = aid.GetCachedViewSpec("End Point Z", context);
                    endPointXSpec.RefreshValues(context, true);
                    endPointYSpec.RefreshValues(context, true);
                    endPointZSpec.RefreshValues(context, true);
                    return;
                }

                // The only other thing is to disallow changing the percent open when the flow is disallowed
                if (Equals(viewName, "Allow Flow"))
                {
                    dynamic po = aid.GetCachedViewSpec("Percent Open Area", context);
                    // Percent Open Area stays enabled exactly while the Allow Flow view is
                    // checked.
                    po.Enabled = view.Checked;
                    return;
                }

                // And add a little bit to rotate the object 90 degrees
                if (Equals(viewName, "Rotate"))
                {
                    // Turns the copy by 90 about the vector the copy itself reports, then flags
                    // the aid. This is the last branch, so any other view name falls out after the
                    // lookups with no further edits.
                    backingCopy.RotateObject(backingCopy.GetRotationVector(context), 90D, context);
                    aid.ScriptRequestsRefreshFromCopy = true;
                }
            }
        }
    }
}
