/*
 * Models a grille as a flat, box-shaped geometry inside a room. It holds an open-area percentage,
 * a location such as the ceiling, a wall or custom, and a plane choice, and keeps its box in step
 * with the room. RefreshFromLegacy loads legacy data and may delete the grill; otherwise it sets
 * size, colour and a centred position from corner start values. The repair pass finds the owning
 * room, clips the grill to a region that depends on the location, pins it to the matching room
 * face and flattens it along that face's normal. updateEngine draws the result as a filled grid
 * spaced from the room's floor tiles, and rotateObject swaps size extents on 90 degree turns.
 */
using System;
using Welvoro.Comm.Base;
using System.ComponentModel;
using Welvoro.Comm;
using System.Windows.Forms;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Singletons;
using Welvoro.CoolSim.Singletons;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using System.Collections.Generic;


namespace Welvoro.CoolSim.Comms
{
    public class Grill : GeometryOrgPlaneComm
    {
        /// <summary>
        /// Plane and location defaults are ceiling in the XZ plane, which matches the first branch
        /// of both GetRotationVector and repair.
        /// </summary>
        private GrillePlaneType m_grillePlane = GrillePlaneType.XZ;
        private GrilleLocationType m_grilleLocationType = GrilleLocationType.Ceiling;
        

        public DoubleComm PercentOpenArea
        {
            get
            {
                // Looks the child up by key and casts it, so it only works after the constructor
                // has added the "Percent Open Area" entry.
                return (DoubleComm)this["Percent Open Area"];
            }
        }

        [Category("Baffle")]
        [Description("The baffle location.")]
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool UseEndPoints
        {
            get { return m_useEndPoints; }
            set { m_useEndPoints = value; }
        }
        private bool m_useEndPoints = false;

        [Category("Grill")]
        [Description("The grill location direction.")]
        [StateProperty(FieldTypes.Text)]
        public virtual GrillePlaneType GrillePlane 
        { 
            get { return m_grillePlane; }
            set { m_grillePlane = value; }
        }

        [Category("Grill")]
        [Description("The grill location type.")]
        [StateProperty(FieldTypes.Text)]
        public virtual GrilleLocationType GrilleLocation 
        { 
            get { return m_grilleLocationType; }
            set { m_grilleLocationType = value; }
        }

        
        
        



        public Grill()
        {
            // The child must be added before the PercentOpenArea property is read, because that
            // getter fetches it by this same key. Open area is limited to 2 to 98 percent and
            // starts at 80.
            Add("Percent Open Area", new DoubleComm());
            PercentOpenArea.RangeMax = 98.0;
            PercentOpenArea.RangeMin = 2.0;
            PercentOpenArea.Value = 80.0;
            m_grilleLocationType = GrilleLocationType.Ceiling;
            // Each colour channel is copied on its own from the shared "Grill" colour entry into
            // this object's own Color components.
            Color.R.Value = (CoolSimColors.Instance["Grill"].R.Value);
            Color.G.Value = (CoolSimColors.Instance["Grill"].G.Value);
            Color.B.Value = (CoolSimColors.Instance["Grill"].B.Value);
            Color.A.Value = (CoolSimColors.Instance["Grill"].A.Value);
        }

        [LaunchableMethod("Geometry")]
        public override void RefreshFromLegacy(ICommContext context)
        {
            BoolComm status;
            StringComm name;
            // Archival items skip the existence, visibility and name checks and go straight to
            // copying the dimension data below.
            if (!IsArchivalItem)
            {
                status = (BoolComm)Legacy["Grill Existence Flag"];
                IsGeometryActive = status.Value;
                status = (BoolComm)Legacy["Grill Visibility Flag"];
                IsGeometryVisible = status.Value;
                name = (StringComm)Legacy["Grill Name"];

                // An inactive legacy grill, or one without a name, is detached from its parent and
                // from its geometry parent and then leaves the method early, so none of the size
                // or position code below runs for it.
                if (!IsGeometryActive || string.IsNullOrEmpty(name.Value))
                {
                    this.RemoveFromParent();
                    if (!string.IsNullOrEmpty(GeometryParent))
                    {
                        GetGeometryParent(context).RemoveChildGeometry(GUID);
                        GeometryParent = "";
                    }
                    // The object is passed to the recycle library only when the application runs
                    // in debug mode.
                    if (context.CurrentMainApplication.IsRunningInDebugMode(context))
                    {
                        context.CurrentMainApplication.GetRecycleLibrary().RecycleObject(this, context);
                    }
                    return;
                }

               


                // Keeps the legacy name unless the parent already holds that name, in which case
                // the parent supplies the next available name so names stay unique.
                Name = string.IsNullOrEmpty(name.Value) ? Parent.GetNextAvailableName(getCommonName()) : (
                    Parent.Contains(name.Value) ? Parent.GetNextAvailableName(name.Value) : name.Value);
            }

            PercentOpenArea.Value = ((DoubleComm)Legacy["Grill Percent Open Area"]).Value;

            Color.R.Value = (((ColorComm)Legacy["Grill Color"]).R.Value);
            Color.G.Value = (((ColorComm)Legacy["Grill Color"]).G.Value);
            Color.B.Value = (((ColorComm)Legacy["Grill Color"]).B.Value);
            // Red, green and blue come from the legacy colour, but alpha is always forced to 0.5
            // here, whatever the legacy value holds.
            Color.A.Value = 0.5;

            // Legacy length maps to the X extent and width to the Z extent; the Y extent is left
            // as it was.
            Size.X.Value = ((DoubleComm)Legacy["Grill Length"]).Value;
            Size.Z.Value = ((DoubleComm)Legacy["Grill Width"]).Value;

            // The room is found through the GeometryParent GUID; without it the grill cannot be
            // placed at room height, so the method throws.
            Room roomGeo = (Room)SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, CurrentContext);

            if (roomGeo == null)
            {
                throw new Exception("Failed to get room height from room data.");
            }

            // The grill sits at the room's height (its Y size), which puts it on the ceiling.
            Transform.Translation.Y.Value = roomGeo.Size.Y.Value;
            // Legacy positions give the starting corner, and adding half the size turns that into
            // a centre: a start of 2.0 with length 1.2 gives an X centre of 2.6.
            Transform.Translation.X.Value = ((DoubleComm)Legacy["Grill X Start Position"]).Value + 0.5 * Size.X.Value;
            Transform.Translation.Z.Value = ((DoubleComm)Legacy["Grill Z Start Position"]).Value + 0.5 * Size.Z.Value;

            // The base refresh runs last, after this grill's own values have been set.
            base.RefreshFromLegacy(context);
        }

        protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
        {
            // Nothing is drawn while the grill is inactive or being edited.
            if (!IsGeometryActive || IsEditing) return;

            CBTriple<double> displayOff = getDisplayOffset(context);

            GridObject grid = new GridObject();
            grid.Name = Name;
            grid.Filled = true;
            grid.Color.Set(Color.R.Value, Color.G.Value, Color.B.Value, Color.A.Value);
            double minDispOff = 0.0;

            grid.SizeX = Convert.ToSingle(Size.X.Value);
            grid.SizeY = Convert.ToSingle(Size.Y.Value);
            grid.SizeZ = Convert.ToSingle(Size.Z.Value);


            // Any extent that is zero or negative has its display offset component set to zero, so
            // a flat grill is not shifted along its thin axis.
            if (grid.SizeX <= minDispOff)
            {
                displayOff.First = minDispOff;
            }
            if (grid.SizeY <= minDispOff)
            {
                displayOff.Second = minDispOff;
            }
            if (grid.SizeZ <= minDispOff)
            {
                displayOff.Third = minDispOff;
            }

            // The drawn position is the transform plus the display offset, with the constant
            // GrillOffset also added on Y.
            grid.Translation.Set(Transform.Translation.X.Value + displayOff.First, Transform.Translation.Y.Value + displayOff.Second + CoolSimConstants.Instance.GrillOffset.Value, Transform.Translation.Z.Value + displayOff.Third);
            
            grid.TextFaces = AlignFaces.Right | AlignFaces.Top | AlignFaces.Front | AlignFaces.Left | AlignFaces.Bottom | AlignFaces.Back;

            Room roomGeo = (Room)SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, CurrentContext);

            // If the GeometryParent GUID does not resolve, the room is taken from the current root
            // document and this grill is registered as its child, so later lookups by GUID can
            // find the link.
            if (roomGeo == null)
            {
                //Try to get the room geometry based on the current document
                CoolSimDoc coolSimDoc = (CoolSimDoc)context.CurrentRootDocument;
                if (coolSimDoc != null)
                {
                    roomGeo = coolSimDoc.GetRoom();
                    roomGeo.AddChildGeometry(GUID);
                }
            }

            if (roomGeo == null)
            {
                throw new Exception("Failed to get room height from room data.");
            }

            // Grid spacing is half the room's floor tile size, so a tile size of 2.0 gives lines
            // every 1.0. An axis whose display offset equals exactly 0.0275 gets a spacing of zero
            // instead.
            float gridSize = Convert.ToSingle(roomGeo.FloorTileSize.Value)*0.5f;
            grid.SpacingX = (displayOff.First == 0.0275) ? 0 : gridSize;
            grid.SpacingY = (displayOff.Second == 0.0275) ? 0 : gridSize;
            grid.SpacingZ = (displayOff.Third == 0.0275) ? 0 : gridSize;

            ColorComm outlineColor = CoolSimColors.Instance["Grill Outline"];
            grid.LineColor.Set(outlineColor.R.Value, outlineColor.G.Value, outlineColor.B.Value, outlineColor.A.Value);
            CreateObject(grid);
        }

        /// <summary>
        /// Returns a unit vector along the grill's normal axis: Y for the ceiling or a custom XZ
        /// plane, Z for the X walls or a custom XY plane, and X for the Z walls or a custom YZ
        /// plane. Any other combination gives (0, 0, 0).
        /// </summary>
        public virtual CBTriple<double> GetRotationVector(ICommContext context) 
        {
            CBTriple<double> rotVec = new CBTriple<double>(0.0, 0.0, 0.0);
            if (GrilleLocation == GrilleLocationType.Ceiling ||
                (GrilleLocation == GrilleLocationType.Custom && GrillePlane == GrillePlaneType.XZ))
            {
                rotVec.Second = 1;
            }
            else if (GrilleLocation == GrilleLocationType.NegXWall ||
                     GrilleLocation == GrilleLocationType.PosXWall ||
                     (GrilleLocation == GrilleLocationType.Custom && GrillePlane == GrillePlaneType.XY))
            {
                rotVec.Third = 1;
            }
            else if (GrilleLocation == GrilleLocationType.NegZWall ||
                     GrilleLocation == GrilleLocationType.PosZWall ||
                     (GrilleLocation == GrilleLocationType.Custom && GrillePlane == GrillePlaneType.YZ))
            {
                rotVec.First = 1;
            }

            return rotVec;
        }

        /// <summary>
        /// Rotation changes only the size, and only for exactly 90 degrees about a unit axis. The
        /// two extents across that axis are swapped: about Y, a size of (2, 0, 1) becomes (1, 0,
        /// 2). Other angles or vectors leave the size unchanged, and the translation is never
        /// touched here.
        /// </summary>
        protected override void rotateObject(CBTriple<double> rotVec, double degrees, ICommContext context)
        {
            if (degrees == 90.0)
            {
                if (rotVec.First == 0 && rotVec.Second == 0 && rotVec.Third == 1)
                {
                    double x = Size.Y.Value;
                    Size.Y.Value = Size.X.Value;
                    Size.X.Value = x;
                }
                else if (rotVec.First == 0 && rotVec.Second == 1 && rotVec.Third == 0)
                {
                    double z = Size.Z.Value;
                    Size.Z.Value = Size.X.Value;
                    Size.X.Value = z;
                }
                else if (rotVec.First == 1 && rotVec.Second == 0 && rotVec.Third == 0)
                {
                    double z = Size.Z.Value;
                    Size.Z.Value = Size.Y.Value;
                    Size.Y.Value = z;
                }

            }
        }

        private void repair_old(Dictionary<string, object> data, ICommContext context)
        {
            if (!IsGeometryActive) return;
            IContainerComm parent = GetNextCommParentByType("CoolSimDoc");
            Room roomGeo = null;


            if (parent is CoolSimDoc)
            {
                roomGeo = ((CoolSimDoc)parent).GetRoom();

            }
            else if (!string.IsNullOrEmpty(GeometryParent))
            {
                IGeometryComm geometry = SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
                if (geometry != null && geometry is Room)
                {
                    roomGeo = (Room)geometry;
                }
            }

            if (roomGeo != null)
            {

                CBTuple<DoubleTriple> myBounds = GetBounds(context);

                CBTuple<DoubleTriple> roomBounds = roomGeo.GetRoomBounds(context);


                clipObject(roomBounds, ClipType.Full, context);

                if (GrilleLocation == GrilleLocationType.Ceiling)
                {
                    Transform.Translation.Y.Value = roomGeo.Transform.Translation.Y.Value + roomGeo.Size.Y.Value;
                }
                else
                {
                    ((MessageLibrary)((IContainerComm)context.CurrentApplication)["Messages"]).AddWarning("Beta Function Unavailable",
                        "Unfortunately, '" + GrilleLocation.ToString() + "' is unavailable at this time.", context);

                    Transform.Translation.Y.Value = roomGeo.Transform.Translation.Y.Value + roomGeo.Size.Y.Value;
                }



                PerformSnap(context);


            }

            base.repair(data, context);
        }

        /// <summary>
        /// Inactive grills are not repaired, and the base repair is skipped as well.
        /// </summary>
        protected override void repair(Dictionary<string, object> data, ICommContext context)
        {
            if (!IsGeometryActive) return;

            getDisplayOffset(context);

            // The room comes from the nearest CoolSimDoc ancestor. If there is none, the
            // GeometryParent GUID is used, but only when it resolves to a Room.
            IContainerComm parent = GetNextCommParentByType("CoolSimDoc");
            Room roomGeo = null;


            if (parent is CoolSimDoc)
            {
                roomGeo = ((CoolSimDoc)parent).GetRoom();
                
            }
            else if (!string.IsNullOrEmpty(GeometryParent))
            {
                IGeometryComm geometry = SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
                if (geometry != null && geometry is Room)
                {
                    roomGeo = (Room)geometry;
                }
            }

            if (roomGeo != null)
            {
                // Makes sure the room lists this grill as a child, so the link holds both ways
                // before any bounds are used.
                if (!roomGeo.GetAllGeometryChildren(context).Contains(this))
                {
                    roomGeo.AddChildGeometry(GUID);
                }

                CBTuple<DoubleTriple> bounds = GetBounds(context);

                
               
                CBTuple<DoubleTriple> finalBounds; 
                finalBounds = new CBTuple<DoubleTriple>();

                // The clipping region depends on location: the whole room for custom, the ceiling
                // return bounds for the ceiling, and the plenum supply bounds for any wall.
                if (GrilleLocation == GrilleLocationType.Custom)
                    finalBounds = roomGeo.GetAllBounds(context);
                else if (GrilleLocation == GrilleLocationType.Ceiling)
                    finalBounds = roomGeo.GetCeilingReturnBounds(context);
                else
                    finalBounds = roomGeo.GetPlenumSupplyBounds(context);

                // The grill is snapped first and then clipped, so the snapped position is the one
                // kept inside the chosen region.
                PerformSnap(context);
                clipObject(finalBounds, ClipType.Full, context);

                // For a fixed location, only the coordinate along that face's normal is pinned to
                // the room translation plus or minus the room size. For example, a room at Y 0
                // with height 3 puts a ceiling grill at Y 3.
                if (GrilleLocation != GrilleLocationType.Custom)
                {
                    switch (GrilleLocation)
                    {
                        case GrilleLocationType.Ceiling:
                            Transform.Translation.Y.Value = roomGeo.Transform.Translation.Y.Value + roomGeo.Size.Y.Value;
                            break;
                        case GrilleLocationType.NegXWall:
                            Transform.Translation.X.Value = roomGeo.Transform.Translation.X.Value - roomGeo.Size.X.Value;
                            break;
                        case GrilleLocationType.PosXWall:
                            Transform.Translation.X.Value = roomGeo.Transform.Translation.X.Value + roomGeo.Size.X.Value;
                            break;
                        case GrilleLocationType.NegZWall:
                            Transform.Translation.Z.Value = roomGeo.Transform.Translation.Z.Value - roomGeo.Size.Z.Value;
                            break;
                        case GrilleLocationType.PosZWall:
                            Transform.Translation.Z.Value = roomGeo.Transform.Translation.Z.Value + roomGeo.Size.Z.Value;
                            break;
                    }

                }

                // Bounds are read again because the snap, clip and pinning above may all have
                // moved or resized the grill.
                bounds = GetBounds(context);

                bool changed = false;
                double offset = 1.0;

                // For each plane, the extent along the normal is collapsed to its lower
                // coordinate. Each in-plane extent that has shrunk to nothing grows by 1.0. For a
                // ceiling grill, Y from 3.0 to 3.2 becomes 3.0 to 3.0, and X from 1.0 to 1.0
                // becomes 1.0 to 2.0.
                if (GrilleLocation == GrilleLocationType.Ceiling ||
                    (GrilleLocation == GrilleLocationType.Custom && GrillePlane == GrillePlaneType.XZ))
                {
                    if (!GeometryComm.compareIsClose(bounds.First.Y, bounds.Second.Y))
                    {
                        bounds.Second.Y = bounds.First.Y;
                        changed = true;
                    }
                    if (GeometryComm.compareIsClose(bounds.Second.Z, bounds.First.Z))
                    {
                        bounds.Second.Z += offset;
                        changed = true;

                    }
                    if (GeometryComm.compareIsClose(bounds.Second.X, bounds.First.X))
                    {
                        bounds.Second.X +=  offset;
                        changed = true;
                    }

                }
                else if (GrilleLocation == GrilleLocationType.NegXWall || GrilleLocation == GrilleLocationType.PosXWall ||
                    (GrilleLocation == GrilleLocationType.Custom && GrillePlane == GrillePlaneType.XY))
                {
                    if (!GeometryComm.compareIsClose(bounds.First.Z, bounds.Second.Z))
                    {
                        bounds.Second.Z = bounds.First.Z;
                        changed = true;
                    }
                    if (GeometryComm.compareIsClose(bounds.Second.X, bounds.First.X))
                    {
                        bounds.Second.X += offset;
                        changed = true;
                    }
                    if (GeometryComm.compareIsClose(bounds.Second.Y, bounds.First.Y))
                    {
                        bounds.Second.Y += offset;
                        changed = true;
                    }
                }
                else if (GrilleLocation == GrilleLocationType.NegZWall || GrilleLocation == GrilleLocationType.PosZWall ||
                    (GrilleLocation == GrilleLocationType.Custom && GrillePlane == GrillePlaneType.YZ))
                {
                    if (!GeometryComm.compareIsClose(bounds.First.X, bounds.Second.X))
                    {
                        bounds.Second.X = bounds.First.X;
                        changed = true;
                    }
                    if (GeometryComm.compareIsClose(bounds.Second.Y, bounds.First.Y))
                    {
                        bounds.Second.Y += offset;
                        changed = true;
                    }
                    if (GeometryComm.compareIsClose(bounds.Second.Z, bounds.First.Z))
                    {
                        bounds.Second.Z += offset;
                        changed = true;
                    }

                }

                // Size and a centred translation are rebuilt from the adjusted bounds, then the
                // grill is clipped again so the 1.0 growth cannot leave it outside the region.
                if (changed)
                {
                    Size.X.Value = bounds.Second.X - bounds.First.X;
                    Size.Y.Value = bounds.Second.Y - bounds.First.Y;
                    Size.Z.Value = bounds.Second.Z - bounds.First.Z;

                    Transform.Translation.X.Value = bounds.First.X + 0.5 * Size.X.Value;
                    Transform.Translation.Y.Value = bounds.First.Y + 0.5 * Size.Y.Value;
                    Transform.Translation.Z.Value = bounds.First.Z + 0.5 * Size.Z.Value;
                    clipObject(finalBounds, ClipType.Full, context);
                }


            }

            // The base repair runs in every active case, including when no room was found.
            base.repair(data, context);
        }

        /// <summary>
        /// "Grille" is the base from which default names are built.
        /// </summary>
        protected override string getBaseName()
        {
            return "Grille";
        }
    }
}
