/*
 * Refreshes a baffle's property editor so that its fields match the baffle's current geometry and
 * the room around it. It reads the editor's front copy of the target and returns early unless that
 * copy is a Baffle. Otherwise it builds the allowed Location choices from the room's raised floor
 * and ceiling return. The Plane value decides which start and end fields are enabled and which
 * size is zeroed. The baffle's angle decides where the start point comes from and whether the end
 * fields show end points, sizes or lengths along rotated axes. Snapping and the Geometry, Air Flow
 * and Advanced containers are refreshed last, so they show the values set here.
 */
using Welvoro.Comm;
using Welvoro.RSFLib;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using System;
using Welvoro.CoolSimRSFLib;

namespace Welvoro.CoolSim.Scripts
{
    public partial class BaffleEditorRefresh : CompiledScriptEntry
    {
        public override void DoWork(ICommContext context)
        {
            dynamic document = context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
            dynamic targetObject = context.GetObject("Target");
            IGuiSetupAid editor = targetObject.GetGuiAid();
            dynamic target = editor.GetFrontCopy(context);
            // The type test runs on the editor's front copy rather than on the Target object, so
            // for anything that is not a baffle no editor field is touched.
            if (!CommFactory.IsOfType(target.GetType(), "Baffle"))
            {
                return;
            }
            dynamic room = document.GetRoom();
            dynamic raisedFloor = room.RaisedFloor;
            dynamic ceiling = room.CeilingReturn;
            // Worked cases: with only a raised floor the string becomes "InPlenum,InRoom,Custom",
            // and with only a ceiling return it becomes "InCeiling,InRoom,Custom". With neither it
            // is "InRoom,Custom". With both, the ceiling assignment overwrites the plenum entry,
            // so the last check replaces the whole string with one naming all four choices.
            string exitLocation = "";
            if (Py.Truth(raisedFloor))
            {
                exitLocation = "InPlenum,";
            }

            if (Py.Truth(ceiling))
            {
                exitLocation = "InCeiling,";
            }
            exitLocation = exitLocation + "InRoom,Custom";

            if (Py.Truth(raisedFloor) && Py.Truth(ceiling))
            {
                exitLocation = "InRoom,Custom,InPlenum,InCeiling,";
            }

            var myLocation = EditorAid.Data(editor, "Location", context);

            // The sizes are held as dynamic values so that the plane branches below can set one of
            // them to zero and the start and end arithmetic can work on whatever numeric type the
            // editor returns.
            dynamic XDim = EditorAid.Data(editor,"Size.X", context).Value,
                YDim = EditorAid.Data(editor,"Size.Y", context).Value,
                ZDim = EditorAid.Data(editor,"Size.Z", context).Value;

            dynamic XPos = EditorAid.Data(editor,"Transform.Translation.X", context).Value,
                YPos = EditorAid.Data(editor,"Transform.Translation.Y", context).Value,
                ZPos = EditorAid.Data(editor,"Transform.Translation.Z", context).Value;

            dynamic LocationCtl = editor.GetCachedViewSpec("Location", context);
            var planeCtl = EditorAid.Data(editor, "Plane", context);
            var UseEndPointsCtl = EditorAid.Data(editor, "Allow Flow", context);

            // The target's UseEndPoints flag drives both check-box temps. Use End Points copies it
            // and Use Size gets its opposite. Each spec is refreshed straight after its temp value
            // is written.
            dynamic useEndPointFlag = target.UseEndPoints;

            dynamic UseEndPointsSpec = editor.GetCachedViewSpec("Use End Points", context);
            EditorAid.Temp(editor, "Use End Points", context).Value = useEndPointFlag;
            UseEndPointsSpec.RefreshValues(context, true);

            dynamic UseSizeSpec = editor.GetCachedViewSpec("Use Size", context);

            if (Py.Truth(useEndPointFlag)) {
                EditorAid.Temp(editor, "Use Size", context).Value = false;
            }
            else
            {
                EditorAid.Temp(editor, "Use Size", context).Value = true;
            }

            UseSizeSpec.RefreshValues(context, true);

            var StartPointXSpec = editor.GetCachedViewSpec("Start Point X", context);
            dynamic StartPointYSpec = editor.GetCachedViewSpec("Start Point Y", context);
            var StartPointZSpec = editor.GetCachedViewSpec("Start Point Z", context);
            
            dynamic EndPointXSpec = editor.GetCachedViewSpec("End Point X", context);
            dynamic EndPointZSpec = editor.GetCachedViewSpec("End Point Z", context);
            dynamic EndPointYSpec = editor.GetCachedViewSpec("End Point Y", context);
            var EndPointXTemp = EditorAid.Temp(editor,"End Point X",context);
            var EndPointYTemp = EditorAid.Temp(editor, "End Point Y", context);
            var EndPointZTemp = EditorAid.Temp(editor, "End Point Z", context);

            // The plane is compared as a string. Any value other than YZ, XZ or XY falls through
            // to the last branch, which enables all three end fields and Rotate.
            string plane = Py.Str(planeCtl.Value);
            dynamic rotateFlag = editor.GetCachedViewSpec("Rotate", context);
            if (object.Equals(plane, "YZ"))
            {
                EndPointXSpec.Enabled = false;
                EndPointZSpec.Enabled = true;
                if (Equals(myLocation.Value, "Custom"))
                {
                    StartPointYSpec.Enabled = true;
                    EndPointYSpec.Enabled = true;
                }
                else
                {
                    StartPointYSpec.Enabled = false;
                    EndPointYSpec.Enabled = false;
                }
                // Rotate is enabled only when the two in-plane sizes differ; for example, a 2 by 2
                // YZ baffle disables it. Zeroing the X size makes the start and end computed below
                // lie on the baffle's X position.
                rotateFlag.Enabled = YDim != ZDim;
                XDim = 0;
            }
            else if (object.Equals(plane, "XZ")){
                EndPointXSpec.Enabled = true;
                EndPointZSpec.Enabled = true;
                StartPointYSpec.Enabled = true;
                EndPointYSpec.Enabled = false;
                // In XZ, Y is the normal axis, so the Y end field is disabled and the Y size is
                // zeroed.
                rotateFlag.Enabled = XDim != ZDim;
                YDim = 0;
            }
            else if (object.Equals(plane, "XY"))
            {
                EndPointXSpec.Enabled = true;
                if (Equals(myLocation.Value, "Custom"))
                {
                    StartPointYSpec.Enabled = true;
                    EndPointYSpec.Enabled = true;
                }
                else
                {
                    StartPointYSpec.Enabled = false;
                    EndPointYSpec.Enabled = false;
                }
                EndPointZSpec.Enabled = false;
                // In XY, Z is the normal axis. Start and end Y stay editable only for a Custom
                // location, as in the YZ branch.
                rotateFlag.Enabled = XDim != YDim;
                ZDim = 0;
            }
            else
            {
                EndPointXSpec.Enabled = true;
                EndPointZSpec.Enabled = true;
                EndPointYSpec.Enabled = true;
                rotateFlag.Enabled = true;
            }

            dynamic startX, startY, startZ;
            // An unrotated baffle starts at its centre minus half its size on each axis; for
            // example, XPos 5 and XDim 2 give startX 4, while a zeroed size leaves the start at
            // the centre. A rotated baffle takes its start from GetBaffleStartPoint.
            if (target.Transform.Angle.Value == 0.0)
            {
                startX = XPos - XDim * 0.5;
                startY = YPos - YDim * 0.5;
                startZ = ZPos - ZDim * 0.5;
            }
            else
            {
                dynamic startPoint = target.GetBaffleStartPoint();
                startX = startPoint.X.Value;
                startY = startPoint.Y.Value;
                startZ = startPoint.Z.Value;
            }

            // In end-point mode an unrotated baffle's end is its start plus its size, so startX 4
            // with XDim 2 shows End (X) as 6.
            if (Py.Truth(useEndPointFlag))
            {
                UseEndPointsSpec.Checked = true;
                UseSizeSpec.Checked = false;
                if (target.Transform.Angle.Value == 0.0)
                {
                    EndPointXSpec.Label = "End (X)";
                    EndPointZSpec.Label = "End (Z)";
                    EndPointYSpec.Label = "End (Y)";
                    EndPointXTemp.Value = startX + XDim;
                    EndPointYTemp.Value = startY + YDim;
                    EndPointZTemp.Value = startZ + ZDim;
                }
                else
                {
                    // A rotated baffle shows the two values from GetBaffleDimensions in the X and
                    // Z fields as lengths along the rotation and inclined axes. Its Y field and
                    // the Use End Points box are hidden, and that box is unchecked.
                    EndPointXSpec.Label = "Length Along Rotation Axis ";
                    EndPointZSpec.Label = "Length Along Inclined Axis ";
                    EndPointYSpec.Visible = false;
                    dynamic dimensions = target.GetBaffleDimensions();
                    EndPointXTemp.Value = dimensions[0];
                    EndPointZTemp.Value = dimensions[1];
                    EndPointYTemp.Value = startZ + ZDim;
                    EndPointZSpec.Enabled = true;
                    EndPointYSpec.Visible = false;
                    UseEndPointsSpec.Visible = false;
                    UseEndPointsSpec.Checked = false;
                }
            }
            else
            {
                // In size mode an unrotated baffle shows its raw sizes, so the size zeroed by the
                // plane branch shows as 0.
                UseEndPointsSpec.Checked = false;
                UseSizeSpec.Checked = true;
                if (target.Transform.Angle.Value == 0.0)
                {
                    EndPointXSpec.Label = "Dimension (X)";
                    EndPointZSpec.Label = "Dimension (Z)";
                    EndPointYSpec.Label = "Dimension (Y)";
                    EndPointXTemp.Value = XDim;
                    EndPointYTemp.Value = YDim;
                    EndPointZTemp.Value = ZDim;
                }
                else
                {
                    EndPointXSpec.Label = "Length Along Rotation Axis";
                    EndPointZSpec.Label = "Length Along Inclined Axis";
                    EndPointYSpec.Visible = false;
                    dynamic dimensions = target.GetBaffleDimensions();
                    EndPointXTemp.Value = dimensions[0];
                    // The size branch places the second dimension in the Z field, as the
                    // end-point branch above does.
                    EndPointZTemp.Value = dimensions[1];
                    EndPointYTemp.Value = startZ + ZDim;
                    EndPointXSpec.Enabled = true;
                    EndPointZSpec.Enabled = true;
                    EndPointYSpec.Visible = false;
                    UseEndPointsSpec.Visible = false;
                    UseEndPointsSpec.Checked = false;
                }
            }

            // The start temps are written after both branches, so they hold the start point chosen
            // by the angle test above.
            EditorAid.Temp(editor, "Start Point X", context).Value = startX;
            EditorAid.Temp(editor, "Start Point Y", context).Value = startY;
            EditorAid.Temp(editor, "Start Point Z", context).Value = startZ;
            EditorAid.Temp(editor, "Rotation Angle2", context);

            dynamic percentOpenArea = editor.GetCachedViewSpec("Percent Open Area", context);
            // Percent Open Area can be edited only while the Allow Flow value is set.
            percentOpenArea.Enabled = UseEndPointsCtl.Value;

            // The Location control's Choices take the comma-separated string built at the top from
            // the room's plenum and ceiling settings.
            LocationCtl.Choices = exitLocation;
            dynamic editorLocation = editor.GetCachedViewSpec("Location", context);
            // Any nonzero angle also locks the Plane selector and blanks the Y end label. The next
            // test enables Location only when the angle is zero.
            if (target.Transform.Angle.Value != 0.0)
            {
                UseEndPointsSpec.Visible = false;
                editor.GetCachedViewSpec("Plane", context).Enabled = false;
                EndPointYSpec.Visible = false;
                EndPointYSpec.Label = " ";
            }

            if (target.Transform.Angle.Value == 0.0)
            {
                editorLocation.Enabled = true;
            }
            else
            {
                editorLocation.Enabled = false;
            }

            // Snapping is refreshed after every temp and spec state is set. Each container is then
            // reset and refreshed so that its displayed controls pick up the new values.
            EditorSnap.Refresh(editor, target, context);
            dynamic geometry = editor.GetContainerViewSpec("Geometry", context);
            geometry.Reset(context, true);
            geometry.RefreshValues(context, true);
            dynamic airFlow = editor.GetContainerViewSpec("Air Flow", context);
            airFlow.Reset(context, true);
            airFlow.RefreshValues(context, true);
            dynamic advanced = editor.GetContainerViewSpec("Advanced", context);
            advanced.Reset(context, true);
            advanced.RefreshValues(context, true);
        }
    }
}
