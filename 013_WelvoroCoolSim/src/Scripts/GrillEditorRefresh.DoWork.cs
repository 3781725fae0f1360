/*
 * Refreshes the grill editor's view from the grill's front copy. It derives start and end points
 * from the stored size and translation, writes them into temporary editor values, and then sets
 * which point and size fields are visible or enabled for the grill's plane. Objects that are not a
 * Grill return before any value is touched. Start and end are filled first, and a plane branch
 * then overwrites the end value on the locked axis, so the order of those steps matters. The two
 * containers are reset and refreshed last, after every value and enabled flag has been set.
 */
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
        /// Reads the target and its GUI aid from the context, and changes both the front copy's
        /// plane and the view specs in place.
        /// </summary>
        public override void DoWork(ICommContext context)
        {
            dynamic target = context.GetObject("Target");
            IGuiSetupAid guiAid = target.GetGuiAid();
            dynamic frontCopy = guiAid.GetFrontCopy( context);
			//only grill objects are handled by this editor
            if (!CommFactory.IsOfType( frontCopy.GetType(), "Grill")) return;

            //these are the nominal input geometric view specs.
            dynamic startXTemp = EditorAid.Temp(guiAid, "Start Point X", context);
            dynamic startYTemp = EditorAid.Temp(guiAid, "Start Point Y", context);
            dynamic startZTemp = EditorAid.Temp(guiAid, "Start Point Z", context);
            dynamic endXTemp = EditorAid.Temp(guiAid, "End Point X", context);
            dynamic endYTemp = EditorAid.Temp(guiAid, "End Point Y", context);
            dynamic endZTemp = EditorAid.Temp(guiAid, "End Point Z", context);
            // Size and translation come from the grill's data paths; the point values above are
            // temporary editor values that this method only writes.
            dynamic sizeXData = EditorAid.Data(guiAid, "Size.X", context);
            dynamic sizeYData = EditorAid.Data(guiAid, "Size.Y", context);
            dynamic sizeZData = EditorAid.Data(guiAid, "Size.Z", context);
            dynamic translationXData = EditorAid.Data(guiAid, "Transform.Translation.X", context);
            dynamic translationYData = EditorAid.Data(guiAid, "Transform.Translation.Y", context);
            dynamic translationZData = EditorAid.Data(guiAid, "Transform.Translation.Z", context);

            //the start point is the translation less half of the size
            double startX = translationXData.Value - sizeXData.Value * 0.5;
            // Translation is treated as the grill's center: translation X of 2.0 with size X of
            // 1.0 gives start X 1.5 and, below, end X 2.5.
            double startY = translationYData.Value - sizeYData.Value * 0.5;
            double startZ = translationZData.Value - sizeZData.Value * 0.5;

            //these represent the location values
            startXTemp.Value = startX;
            startYTemp.Value = startY;
            startZTemp.Value = startZ;

            // End is start plus size on every axis here. If GrillePlane matches none of the three
            // types below, these values and the enabled flags of the specs stay as they are.
            endXTemp.Value = startX + sizeXData.Value;
            endYTemp.Value = startY + sizeYData.Value;
            endZTemp.Value = startZ + sizeZData.Value;

            //setup the numeric entry mode
            EditorSnap.Refresh(guiAid, frontCopy, context);

            //don't allow either point editing when we are in size mode
            dynamic grillePlane = guiAid.GetCachedViewSpec("GrillePlane", context);

            dynamic useSizeInput = guiAid.GetContainerViewSpec("Use Size Input", context);
            dynamic useEndInput = guiAid.GetContainerViewSpec("Use End Input", context);

            dynamic startXSpec = guiAid.GetCachedViewSpec("Start Point X", context);
            dynamic startZSpec = guiAid.GetCachedViewSpec("Start Point Z", context);
            dynamic endXSpec = guiAid.GetCachedViewSpec("End Point X", context);
            dynamic endZSpec = guiAid.GetCachedViewSpec("End Point Z", context);

            dynamic sizeXSpec = guiAid.GetCachedViewSpec("Size.X", context);
            dynamic sizeYSpec = guiAid.GetCachedViewSpec("Size.Y", context);
            dynamic sizeZSpec = guiAid.GetCachedViewSpec("Size.Z", context);

            dynamic useEnd = EditorAid.Temp(guiAid, "Use End Points", context);
            dynamic useSize = EditorAid.Temp(guiAid, "Use Size", context);
            // Only one input group is shown at a time: Use End Points is set to the inverse of Use
            // Size, and the two containers get opposite visibility.
            bool curValue = useSize.Value;
            useEnd.Value = !curValue;
            useSizeInput.Visible = curValue;
            useEndInput.Visible = !curValue;

            // The plane field is editable only for a Custom location. Any other location disables
            // it and derives the plane, overwriting the copy's GrillePlane.
            if (frontCopy.GrilleLocation == GrilleLocationType.Custom)
            {
                grillePlane.Enabled = true;
            }
            else
            {
                grillePlane.Enabled = false;

                // Ceiling maps to XZ, the X walls to YZ and the Z walls to XY; a location matched
                // by none of these keeps its current plane.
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
				// On a YZ plane X is the normal, so end X equals start X and the X start, end and
				// size fields are disabled.
				endXTemp.Value = startXTemp.Value;
				endYTemp.Value = startYTemp.Value + sizeYData.Value;
				endZTemp.Value = startZTemp.Value + sizeZData.Value;

				endXSpec.Enabled = false;
				endZSpec.Enabled = true;
				startXSpec.Enabled = false;
				startZSpec.Enabled = true;

				sizeXSpec.Enabled = false;
				sizeYSpec.Enabled = true;
				sizeZSpec.Enabled = true;
			}
			else if (frontCopy.GrillePlane == GrillePlaneType.XZ)
			{
				endXTemp.Value = startXTemp.Value + sizeXData.Value;
				endYTemp.Value = startYTemp.Value;
				endZTemp.Value = startZTemp.Value + sizeZData.Value;

				// This branch enables all four point fields and locks Size.Y, since Y is fixed on
				// an XZ plane.
				endXSpec.Enabled = true;
				endZSpec.Enabled = true;
				startXSpec.Enabled = true;
				startZSpec.Enabled = true;

				sizeXSpec.Enabled = true;
				sizeYSpec.Enabled = false;
				sizeZSpec.Enabled = true;
			}
			else if (frontCopy.GrillePlane == GrillePlaneType.XY)
			{
				// On an XY plane Z is the normal, so end Z equals start Z and the Z fields are
				// disabled.
				endXTemp.Value = startXTemp.Value + sizeXData.Value;
				endYTemp.Value = startYTemp.Value + sizeYData.Value;
				endZTemp.Value = startZTemp.Value;

				endXSpec.Enabled = true;
				endZSpec.Enabled = false;
				startXSpec.Enabled = true;
				startZSpec.Enabled = false;

				sizeXSpec.Enabled = true;
				sizeYSpec.Enabled = true;
				sizeZSpec.Enabled = false;
			}

            dynamic geo = guiAid.GetContainerViewSpec("Geometry", context);
            // Geometry is reset and its values refreshed only after all values and enabled flags
            // above are set.
            geo.Reset(context, true);
            geo.RefreshValues(context, true);

            dynamic adv = guiAid.GetContainerViewSpec("Advanced", context);
            adv.Reset(context, true);
            adv.RefreshValues(context, true);
        }
    }
}
