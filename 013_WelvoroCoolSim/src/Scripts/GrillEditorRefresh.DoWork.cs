using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Context;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim;
using Welvoro;


namespace Welvoro.CoolSim.Scripts
{
    public partial class GrillEditorRefresh : CompiledScriptEntry
    {
        /// <summary>
        /// Rebuilds the derived point fields of a grill from its size and translation, then sets
        /// field visibility and edit states.
        /// </summary>
        public override void DoWork(ICommContext context)
        {
            dynamic editingAid = context.GetObject("Target");
            IGuiSetupAid guiAid = editingAid.GetGuiAid();
            dynamic frontCopy = guiAid.GetFrontCopy( context);
			//only grill objects are handled by this editor
            if (!CommFactory.IsOfType( frontCopy.GetType(), "Grill")) return;

            //these are the nominal input geometric view specs.
            dynamic temp1 = EditorAid.Temp(guiAid, "Start Point X", context);
            dynamic temp2 = EditorAid.Temp(guiAid, "Start Point Y", context);
            dynamic temp3 = EditorAid.Temp(guiAid, "Start Point Z", context);
            dynamic temp4 = EditorAid.Temp(guiAid, "End Point X", context);
            dynamic temp5 = EditorAid.Temp(guiAid, "End Point Y", context);
            dynamic temp6 = EditorAid.Temp(guiAid, "End Point Z", context);
            dynamic data1 = EditorAid.Data(guiAid, "Size.X", context);
            dynamic data2 = EditorAid.Data(guiAid, "Size.Y", context);
            dynamic data3 = EditorAid.Data(guiAid, "Size.Z", context);
            dynamic data4 = EditorAid.Data(guiAid, "Transform.Translation.X", context);
            dynamic data5 = EditorAid.Data(guiAid, "Transform.Translation.Y", context);
            dynamic data6 = EditorAid.Data(guiAid, "Transform.Translation.Z", context);

            //the start point is the translation less half of the size
            double param1 = data4.Value - data1.Value * 0.5;
            double param2 = data5.Value - data2.Value * 0.5;
            double param3 = data6.Value - data3.Value * 0.5;

            //these represent the location values
            temp1.Value = param1;
            temp2.Value = param2;
            temp3.Value = param3;

            // The end point is the start plus the full size, e.g. translation 2 and size 1 give
            // start 1.5 and end 2.5 on that axis.
            temp4.Value = param1 + data1.Value;
            temp5.Value = param2 + data2.Value;
            temp6.Value = param3 + data3.Value;

            //setup the numeric entry mode
            EditorSnap.Refresh(guiAid, frontCopy, context);

            //don't allow either point editing when we are in size mode
            dynamic grillePlane = guiAid.GetCachedViewSpec("GrillePlane", context);

            dynamic end = guiAid.GetContainerViewSpec("Use Size Input", context);
            dynamic size = guiAid.GetContainerViewSpec("Use End Input", context);

            dynamic p1 = guiAid.GetCachedViewSpec("Start Point X", context);
            dynamic p2 = guiAid.GetCachedViewSpec("Start Point Z", context);
            dynamic p4 = guiAid.GetCachedViewSpec("End Point X", context);
            dynamic p5 = guiAid.GetCachedViewSpec("End Point Z", context);

            dynamic s1 = guiAid.GetCachedViewSpec("Size.X", context);
            dynamic s2 = guiAid.GetCachedViewSpec("Size.Y", context);
            dynamic s3 = guiAid.GetCachedViewSpec("Size.Z", context);

            dynamic useEnd = EditorAid.Temp(guiAid, "Use End Points", context);
            dynamic useSize = EditorAid.Temp(guiAid, "Use Size", context);
            bool curValue = useSize.Value;
            // The two mode flags are kept opposite, so exactly one input container is shown.
            useEnd.Value = !curValue;
            end.Visible = curValue;
            size.Visible = !curValue;

            // Only a custom location lets the user pick the plane; every fixed location overwrites
            // GrillePlane before the plane checks below read it.
            if (frontCopy.GrilleLocation == GrilleLocationType.Custom)
            {
                grillePlane.Enabled = true;
            }
            else
            {
                grillePlane.Enabled = false;

                if (frontCopy.GrilleLocation == GrilleLocationType.Ceiling)
                {
                    frontCopy.GrillePlane = GrillePlaneType.XZ;
                }
                else if( frontCopy.GrilleLocation == GrilleLocationType.PosXWall || frontCopy.GrilleLocation == GrilleLocationType.NegXWall)
                {
                    frontCopy.GrillePlane = GrillePlaneType.YZ;
                }
                else if (frontCopy.GrilleLocation == GrilleLocationType.PosZWall || frontCopy.GrilleLocation == GrilleLocationType.NegZWall)
                {
                    frontCopy.GrillePlane = GrillePlaneType.XY;
                }
            }

			//place the end point on the plane and lock the axis normal to it
		    if (frontCopy.GrillePlane == GrillePlaneType.YZ)
			{
				// X is normal to this plane, so the end point keeps the start X instead of the
				// start plus size set earlier; Y and Z still span the size.
				temp4.Value = temp1.Value;
				temp5.Value = temp2.Value + data2.Value;
				temp6.Value = temp3.Value + data3.Value;

				// X is fixed on a YZ plane, so the X entries of both points and Size.X are locked
				// while Y and Z stay editable.
				p4.Enabled = false;
				p5.Enabled = true;
				p1.Enabled = false;
				p2.Enabled = true;

				s1.Enabled = false;
				s2.Enabled = true;
				s3.Enabled = true;
			}
			else if (frontCopy.GrillePlane == GrillePlaneType.XZ)
			{
				// Y is normal to this plane, so the end point keeps the start Y and only X and Z
				// span the size.
				temp4.Value = temp1.Value + data1.Value;
				temp5.Value = temp2.Value;
				temp6.Value = temp3.Value + data3.Value;

				// This branch enables all four point fields and locks Size.Y, since Y is fixed on
				// an XZ plane.
				p4.Enabled = true;
				p5.Enabled = true;
				p1.Enabled = true;
				p2.Enabled = true;

				s1.Enabled = true;
				s2.Enabled = false;
				s3.Enabled = true;
			}
			else if (frontCopy.GrillePlane == GrillePlaneType.XY)
			{
				// Z is normal to this plane, so the end point keeps the start Z and only X and Y
				// span the size.
				temp4.Value = temp1.Value + data1.Value;
				temp5.Value = temp2.Value + data2.Value;
				temp6.Value = temp3.Value;

				// Z is fixed on an XY plane, so the Z entries of both points and Size.Z are
				// locked.
				p4.Enabled = true;
				p5.Enabled = false;
				p1.Enabled = true;
				p2.Enabled = false;

				s1.Enabled = true;
				s2.Enabled = true;
				s3.Enabled = false;
			}

            dynamic geo = guiAid.GetContainerViewSpec("Geometry", context);
            // Each panel is reset before its values are refreshed, so it is rebuilt after the
            // values and edit states above are set.
            geo.Reset(context, true);
            geo.RefreshValues(context, true);

            dynamic adv = guiAid.GetContainerViewSpec("Advanced", context);
            adv.Reset(context, true);
            adv.RefreshValues(context, true);
        }
    }
}
