/*
 * Runs when the editor applies changes to a target object, but only if the object's editable front
 * copy is a baffle. It snaps the edited values, raises end-point inputs that fall below their
 * floors and matches display units between linked fields. It then works out the size from the
 * start and end inputs, sets the location if the Location view changed and zeroes the size across
 * the baffle's plane. Last, it places the translation from the start point and that size, repairs
 * the copy and asks for a refresh from it. The steps depend on this order: clamping comes before
 * sizing, and plane zeroing comes before the translation is computed.
 */
using System.Collections.Generic;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;

namespace Welvoro.CoolSim.Scripts {
    [CompiledScript("BaffleEditorApply")]
    public partial class BaffleEditorApply : CompiledScriptEntry {
        public override void DoWork(ICommContext context) {
            dynamic myApp = context.CurrentApplication;
            dynamic mySession = myApp.Session;
            dynamic myRoom = mySession.CurrentContext.CurrentRootDocument;
            dynamic theTarget = context.GetObject("Target");
            IGuiSetupAid mySetup = theTarget.GetGuiAid();
            // All edits below go to this front copy; the refresh flags at the end make the editor
            // reload from it.
            dynamic myData = mySetup.GetFrontCopy(context);

            // Any other type returns at once, so nothing is snapped, changed or refreshed.
            if (!CommFactory.IsOfType(myData.GetType(), "Baffle")) return;

            EditorSnap.Apply(mySetup, myData, context);

            dynamic mySizeX = EditorAid.Data(mySetup, "Size.X", context);
            dynamic mySizeY = EditorAid.Data(mySetup, "Size.Y", context);
            dynamic mySizeZ = EditorAid.Data(mySetup, "Size.Z", context);
            dynamic myTranslationX = EditorAid.Data(mySetup, "Transform.Translation.X", context);
            dynamic myTranslationY = EditorAid.Data(mySetup, "Transform.Translation.Y", context);
            dynamic myTranslationZ = EditorAid.Data(mySetup, "Transform.Translation.Z", context);
            dynamic myLocation = EditorAid.Data(mySetup, "Location", context);
            dynamic myAllowFlow = EditorAid.Data(mySetup, "Allow Flow", context);

            dynamic myUseEndPoints = EditorAid.Temp(mySetup, "Use End Points", context);
            dynamic myUseEndPointsSpec = mySetup.GetCachedViewSpec("Use End Points", context);
            dynamic UseSize = EditorAid.Temp(mySetup, "Use Size", context);
            dynamic myUseSize = mySetup.GetCachedViewSpec("Use Size", context);

            dynamic myStartX = EditorAid.Temp(mySetup, "Start Point X", context);
            dynamic myStartY = EditorAid.Temp(mySetup, "Start Point Y", context);
            dynamic myStartZ = EditorAid.Temp(mySetup, "Start Point Z", context);
            dynamic myEndX = EditorAid.Temp(mySetup, "End Point X", context);
            dynamic myEndY = EditorAid.Temp(mySetup, "End Point Y", context);
            dynamic myEndZ = EditorAid.Temp(mySetup, "End Point Z", context);

            // Each clamp writes through a freshly fetched field rather than the variable read
            // above.
            if (myEndX.Value < .0) EditorAid.Temp(mySetup, "End Point X", context).Value = .0;

            bool useEndPoints = (bool)myUseEndPoints.Value;
            double minEndY = (double)myRoom.GetRoom().SupplyPlenumHeight.Value;
            // The Y floor comes from the use-end-points choice and the room's supply plenum
            // height, so End Point Y cannot fall below what the placement rules allow.
            double dY = PlacementRules.BaffleEndPointYFloor(useEndPoints, minEndY);
            if (myEndY.Value < dY) EditorAid.Temp(mySetup, "End Point Y", context).Value = dY;
            if (myEndZ.Value < .0) EditorAid.Temp(mySetup, "End Point Z", context).Value = .0;

            // Translation takes the start points' units and size takes the end points' units, so
            // each derived value matches the units of the inputs it comes from.
            myTranslationX.PreferredUnits = myStartX.PreferredUnits;
            myTranslationY.PreferredUnits = myStartY.PreferredUnits;
            myTranslationZ.PreferredUnits = myStartZ.PreferredUnits;

            myData.UseEndPoints = myUseEndPoints.Value;

            mySizeX.PreferredUnits = myEndX.PreferredUnits;
            mySizeZ.PreferredUnits = myEndZ.PreferredUnits;
            mySizeY.PreferredUnits = myEndY.PreferredUnits;

            /* Section for Size Adjustments */
            if (myData.UseEndPoints) {
                // End points give the size as a span, for example start X 2 and end X 5 give size
                // X 3.
                mySizeX.Value = myEndX.Value - myStartX.Value;
                mySizeZ.Value = myEndZ.Value - myStartZ.Value;
                mySizeY.Value = myEndY.Value - myStartY.Value;
            } else if (myData.Transform.Angle.Value == 0.0) {
                // Without end points and with no rotation, the end-point inputs are taken directly
                // as sizes.
                mySizeX.Value = myEndX.Value;
                mySizeZ.Value = myEndZ.Value;
                mySizeY.Value = myEndY.Value;
            } else {
                // A rotated baffle gets its size from the end X and Z inputs through its own
                // methods; end Y is not passed here.
                myData.GetBaffleDimensions();
                myData.SetBaffleDimensions(myEndX, myEndZ, context);
            }

            dynamic myViewThatChanged = context.GetObject("ViewThatChanged");
            if (myViewThatChanged != null) {
                dynamic myViewName = myViewThatChanged.Name;
                // Location changes only when the Location view triggered this run. "General" maps
                // to Custom, and any unlisted value leaves Location as it was.
                if (Equals(myViewName, "Location")) {
                    dynamic myTempLocation = EditorAid.Data(mySetup, "Location", context).Value;
                    if (Equals(myTempLocation, "General")) {
                        myData.Location = BaffleLocation.Custom;
                    } else if (Equals(myTempLocation, "InRoom")) {
                        myData.Location = BaffleLocation.InRoom;
                    } else if (Equals(myTempLocation, "InPlenum")) {
                        myData.Location = BaffleLocation.InPlenum;
                    } else if (Equals(myTempLocation, "InCeiling")) {
                        myData.Location = BaffleLocation.InCeiling;
                    }
                }
            }

            // This runs after sizing, so the axis across the plane always ends at zero thickness,
            // even when the end-point inputs gave it a size.
            if (myData.Plane == BafflePlane.YZ) {
                mySizeX.Value = 0;
            } else if (myData.Plane == BafflePlane.XZ) {
                mySizeY.Value = 0;
            } else if (myData.Plane == BafflePlane.XY) {
                mySizeZ.Value = 0;
            }

            if (myData.Transform.Angle.Value == 0.0) {
                // For an unrotated baffle, translation is the centre: start 2 plus half of size 3
                // gives 3.5. On the zeroed axis it equals the start.
                myTranslationX.Value = mySizeX.Value * .5 + myStartX.Value;
                myTranslationY.Value = mySizeY.Value * .5 + myStartY.Value;
                myTranslationZ.Value = mySizeZ.Value * .5 + myStartZ.Value;
            } else {
                // For a rotated baffle, the start point goes to the baffle, and the translation is
                // copied back from its transform.
                myData.SetBaffleStartPoint(myStartX, myStartY, myStartZ, context);
                myTranslationX.Value = myData.Transform.Translation.X.Value;
                myTranslationY.Value = myData.Transform.Translation.Y.Value;
                myTranslationZ.Value = myData.Transform.Translation.Z.Value;
            }

            // Repair gets an empty dictionary, so it runs with no extra entries.
            myData.Repair(new Dictionary<string, object>(), context);

            // This asks for a refresh from the edited copy instead of a plain refresh.
            mySetup.ScriptRequestsRefresh = false;
            mySetup.ScriptRequestsRefreshFromCopy = true;
        }
    }
}
