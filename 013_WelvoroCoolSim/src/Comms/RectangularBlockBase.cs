/*
 * Models a box-shaped obstruction in a room. It keeps maker, model, type list, block type and a
 * location code as state properties, and takes its geometry from the brick base. RefreshFromLegacy
 * copies existence, visibility, name, color, size and position from a legacy record, and drops the
 * block from both its parents when it does not exist or has no name. repair then fits the block to
 * its room according to its type: some types are first stretched over the room's extent on certain
 * axes, then the block is snapped and clipped to a box chosen for that type. rotateObject handles
 * rotations about a single coordinate axis only, and replaces the two sizes in the rotated plane
 * with the extents of the turned rectangle.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Singletons;
namespace Welvoro.CoolSim.Comms
{
    /// <summary>
    /// A Rectangular Block object.
    ///</summary>
    //================================================================================================//
    public class RectangularBlockBase : GeometryBrickComm, IBlock
    {
        protected string m_makerName;
        
         /// <summary>
        /// The maker of this block.
        /// </summary>
        [Category("Block")]
        [Description("The maker of this model.")]
        [StateProperty(FieldTypes.Text)]
        public virtual string MakerName
        {
            get { return m_makerName; }
            set { m_makerName = value; }
        }

        protected string m_modelName;

        /// <summary>
        /// The model of this Block.
        /// </summary>
        [Category("Block")]
        [Description("The model of this Block.")]
        [StateProperty(FieldTypes.Text)]
        public virtual string ModelName
        {
            get { return m_modelName; }
            set { m_modelName = value; }
        }

        /// <summary>
        /// A comma-separated list of type names; a derived constructor such as RectangularBlock's
        /// replaces it.
        /// </summary>
        protected string m_availableBlockTypes;

        /// <summary>
        /// The types available to this block.
        /// </summary>
        [Category("Block")]
        [Description("The types available to this block.")]
        [StateProperty(FieldTypes.Text)]
        public virtual string AvailableBlockTypes
        {
            get { return m_availableBlockTypes; }
            set { m_availableBlockTypes = value; }
        }

        /// <summary>
        /// Reads the atom that the constructor registers under "Block Location"; the cast throws if
        /// that entry holds another kind of atom.
        /// </summary>
        public IntegerComm BlockLocation { get { return (IntegerComm)this["Block Location"]; } }

        /// <summary>
        /// Chooses the fitting rule in repair; NotSpecified makes repair return without changes.
        /// </summary>
        protected BlockTypes m_blockType;

        /// <summary>
        /// The type of block.
        /// </summary>
        [Category("Block")]
        [Description("The type of block.")]
        [StateProperty(FieldTypes.Text)]
        public virtual BlockTypes BlockType
        {
            get { return m_blockType; }
            set { m_blockType = value; }
        }

        /// <summary>
        /// Registers the "Block Location" atom that BlockLocation and RefreshFromLegacy read. A
        /// derived constructor runs after this one and may replace the icon, type and type list,
        /// but the atom stays.
        /// </summary>
        public RectangularBlockBase()
        {
            SmallIconResource = "blocksrectangularbtn.png";
            this.Add("Block Location", new IntegerComm());
            m_blockType = BlockTypes.InRoom;
            m_availableBlockTypes = "General,Plenum,Column,Beam,Ceiling,InRoom,CableTrayOH,CableTrayUF";
        }

        //========================================================================================//	
        // Update to the legacy data.
        //----------------------------------------------------------------------------------------//
        [LaunchableMethodAttribute("Geometry")]
        public override void RefreshFromLegacy(ICommContext context)
        {
            // With no legacy record nothing is copied, and the base refresh is skipped as well.
            if (Legacy == null) {
                return;
            }
            // Archival items keep their current flags and name; for them only the color, size and
            // position below are refreshed, and only if they are active.
            if (!IsArchivalItem) {
                IsGeometryActive = ((BoolComm)Legacy["Block Existence Flag"]).Value;
                IsGeometryVisible = ((BoolComm)Legacy["Block Visibility Flag"]).Value;
                string name = ((StringComm)Legacy["Block Name"]).Value;
                // A block that does not exist or has no name is detached from its comm parent and
                // from its geometry parent, and the method returns before the base refresh runs.
                if (!IsGeometryActive || string.IsNullOrEmpty(name)) {
                    RemoveFromParent();
                    if (!string.IsNullOrEmpty(GeometryParent)) {
                        GetGeometryParent(context).RemoveChildGeometry(GUID);
                        GeometryParent = "";
                    }
                    // In debug mode the removed block is also handed to the recycle library.
                    if (context.CurrentMainApplication.IsRunningInDebugMode(context)) {
                        context.CurrentMainApplication.GetRecycleLibrary().RecycleObject(this, context);
                    }
                    return;
                }
                // A name that a sibling already uses is replaced by the parent's next free
                // variant, so duplicate names in legacy data do not clash.
                Name = string.IsNullOrEmpty(name) ? Parent.GetNextAvailableName(getCommonName()) :
                                 Parent.Contains(name) ? Parent.GetNextAvailableName(name) : name;
            }
            if (IsGeometryActive) {
                // Each channel, alpha included, is copied into the existing color atom; the atom
                // itself is not replaced.
                Color.R.Value = ((ColorComm)Legacy["Block Color"]).R.Value;
                Color.G.Value = ((ColorComm)Legacy["Block Color"]).G.Value;
                Color.B.Value = ((ColorComm)Legacy["Block Color"]).B.Value;
                Color.A.Value = ((ColorComm)Legacy["Block Color"]).A.Value;
                // Sizes and the start corner come from the nested module record, while color and
                // location come from the top-level record.
                IContainerComm legacyConnection = (IContainerComm)Legacy["Rectangular Block Module"];
                // Length is the horizontal extent x.
                Size.X.Value = ((DoubleComm)legacyConnection["Rect Block Length"]).Value;
                // Height is the vertical extent y.
                Size.Y.Value = ((DoubleComm)legacyConnection["Rect Block Height"]).Value;
                // Width is the perpendicular horizontal extent z.
                Size.Z.Value = ((DoubleComm)legacyConnection["Rect Block Width"]).Value;
                // Translation is the center; legacy gives the start corner.
                Transform.Translation.X.Value = ((DoubleComm)legacyConnection["Rect Block Start X"]).Value + 0.5 * Size.X.Value;
                // As for X, each axis reads the size already set above, so sizes must be assigned
                // first: a start Y of 0 with a height of 2.2 gives a center Y of 1.1.
                Transform.Translation.Y.Value = ((DoubleComm)legacyConnection["Rect Block Start Y"]).Value + 0.5 * Size.Y.Value;
                Transform.Translation.Z.Value = ((DoubleComm)legacyConnection["Rect Block Start Z"]).Value + 0.5 * Size.Z.Value;
                // The legacy integer code is kept as it is and also turned into a BlockTypes
                // value, which then decides how repair fits the block.
                BlockLocation.Value = ((IntegerComm)Legacy["Block Location"]).Value;
                BlockType = BlockUtilities.ConvertBlockType(this, BlockLocation.Value);
            }
            // Any block that gets past the checks above reaches the base refresh, whether it is
            // active or not.
            base.RefreshFromLegacy(context);

            // This second removal catches archival items, which skip the first check, and any
            // block still inactive after the base refresh.
            if (!IsGeometryActive) {
                RemoveFromParent();
                if (!string.IsNullOrEmpty(GeometryParent)) {
                    GetGeometryParent(context).RemoveChildGeometry(GUID);
                    GeometryParent = "";
                }
            }
        }

        /// <summary>
        /// Returns the brick base's bounds unchanged.
        /// </summary>
        public override CBTuple<DoubleTriple> GetBounds(ICommContext context)
        {
            return base.GetBounds(context);
        }


        /// <summary>
        /// Fits an active block that has a specified type into its room; the data dictionary is not
        /// read here.
        /// </summary>
        protected override void repair(Dictionary<string, object> data, ICommContext context)
        {
            if (!IsGeometryActive || BlockType == BlockTypes.NotSpecified) {
                return;
            }
            // The room comes from the enclosing CoolSimDoc when there is one. Otherwise it comes
            // from the geometry parent, looked up by GUID and used only if it is a Room. With
            // neither, the block is left as it is.
            IContainerComm doc = GetNextCommParentByType("CoolSimDoc");
            Room room = null;
            if (doc is CoolSimDoc) {
                room = ((CoolSimDoc)doc).GetRoom();				
            } else if (!string.IsNullOrEmpty(GeometryParent)) {
                IGeometryComm comm = SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
                if (comm != null && comm is Room) {
                    room = (Room)comm;
                }
            }
            if (room == null) {
                return;
            }
            GetBounds(context);
            CBTuple<DoubleTriple> p;

            // Each case sets p, the box the block is clipped to at the end, and some cases first
            // resize the block against the room's full bounds.
            switch (BlockType) {
                // General blocks keep their size and are clipped to the full room bounds.
                case BlockTypes.General:
                    p = room.GetAllBounds(context);
                    break;
                // A beam runs along its longer horizontal side. With X 3 and Z 0.5 it is stretched
                // over the room's whole X span and centered on it; otherwise the same is done
                // along Z.
                case BlockTypes.Beam:
                    p = room.GetAllBounds(context);
                    if (Size.X.Value > Size.Z.Value) {
                        Size.X.Value = p.Second.X - p.First.X;
                        Transform.Translation.X.Value = (p.First.X + Size.X.Value * 0.5);
                    } else {
                        Size.Z.Value = p.Second.Z - p.First.Z;
                        Transform.Translation.Z.Value = (p.First.Z + Size.Z.Value * 0.5);
                    }
                    // A beam taller than a quarter of the room height is reset to 0.2: in a room 3
                    // high, any height above 0.75 becomes 0.2, while 0.5 is kept.
                    if (Size.Y.Value > (p.Second.Y - p.First.Y) * 0.25) {
                        Size.Y.Value = 0.2;
                    }
                    break;
                // Always runs along X; its Z and Y sizes are capped by the same quarter-span rule.
                case BlockTypes.BeamX:
                    p = room.GetAllBounds(context);
                    Size.X.Value = p.Second.X - p.First.X;
                    Transform.Translation.X.Value = (p.First.X + Size.X.Value * 0.5);
                    if (Size.Z.Value > (p.Second.Z - p.First.Z) * 0.25) {
                        Size.Z.Value = 0.2;
                    }
                    if (Size.Y.Value > (p.Second.Y - p.First.Y) * 0.25) {
                        Size.Y.Value = 0.2;
                    }
                    break;
                // Always runs along Z; its X and Y sizes are capped by the quarter-span rule.
                case BlockTypes.BeamZ:
                    p = room.GetAllBounds(context);
                    Size.Z.Value = p.Second.Z - p.First.Z;
                    Transform.Translation.Z.Value = (p.First.Z + Size.Z.Value * 0.5);
                    if (Size.X.Value > (p.Second.X - p.First.X) * 0.25) {
                        Size.X.Value = 0.2;
                    }
                    if (Size.Y.Value > (p.Second.Y - p.First.Y) * 0.25) {
                        Size.Y.Value = 0.2;
                    }
                    break;
                // Under-floor blocks keep their size and are clipped only to the plenum supply
                // box.
                case BlockTypes.BlockUF:
                    p = room.GetPlenumSupplyBounds(context);
                    break;
                // Takes the full height of all bounds, then p is swapped for the room bounds, so
                // the final clip uses the room box rather than the full one.
                case BlockTypes.InRoom:
                    p = room.GetAllBounds(context);
                    Size.Y.Value = p.Second.Y - p.First.Y;
                    Transform.Translation.Y.Value = (p.First.Y + Size.Y.Value * 0.5);
                    p = room.GetRoomBounds(context);
                    break;
                // Same full-height stretch as InRoom, but the clip box is the plenum supply
                // region.
                case BlockTypes.Plenum:
                    p = room.GetAllBounds(context);
                    Size.Y.Value = p.Second.Y - p.First.Y;
                    Transform.Translation.Y.Value = (p.First.Y + Size.Y.Value * 0.5);
                    p = room.GetPlenumSupplyBounds(context);
                    break;
                // A column spans the full height and is clipped to the full bounds, which are
                // fetched a second time.
                case BlockTypes.Column:
                    p = room.GetAllBounds(context);
                    Size.Y.Value = p.Second.Y - p.First.Y;
                    Transform.Translation.Y.Value = (p.First.Y + Size.Y.Value * 0.5);
                    p = room.GetAllBounds(context);
                    break;
                // Full height, clipped to the ceiling return region.
                case BlockTypes.Ceiling:
                    p = room.GetAllBounds(context);
                    Size.Y.Value = p.Second.Y - p.First.Y;
                    Transform.Translation.Y.Value = (p.First.Y + Size.Y.Value * 0.5);
                    p = room.GetCeilingReturnBounds(context);
                    break;
                // Overhead trays keep their size and are clipped to the full bounds; under-floor
                // trays below use the plenum supply box.
                case BlockTypes.CableTrayOH:
                    p = room.GetAllBounds(context);
                    break;
                case BlockTypes.CableTrayUF:
                    p = room.GetPlenumSupplyBounds(context);
                    break;
                default: // Shouldn't fall through here.
                    p = room.GetBounds(context);
                    break;
            }
            // Snapping comes before clipping, so the clip makes the last change to where the block
            // ends up.
            PerformSnap(context);
            clipObject(p, ClipType.ClipAnySide, context);
        }

        /// <summary>
        /// Adds BlockType to the property names the base treats as class defaults.
        /// </summary>
        protected override List<string> getClassDefaultPropertyNames()
        {		
            List<string> defaultValues = base.getClassDefaultPropertyNames();
            defaultValues.Add("BlockType");
            return defaultValues;
        }

        /// <summary>
        /// Adds BlockType to the default property names used for tests as well.
        /// </summary>
        protected override List<string> getClassDefaultTestPropertyNames()
        {		
            List<string> defaultValues = base.getClassDefaultTestPropertyNames();
            defaultValues.Add("BlockType");
            
            return defaultValues;
        }

        //========================================================================================//		
        // Specific rotation for only unitary vectors
        //----------------------------------------------------------------------------------------//
        protected override void rotateObject(CBTriple<double> rotVec, double degrees, ICommContext context)
        {
            // x.
            double sizeFirst = Math.Abs(rotVec.First);
            // z.
            double sizeSecond = Math.Abs(rotVec.Second);
            // y.
            double sizeThird = Math.Abs(rotVec.Third);

            // The axis must be a unit vector along one axis. For any other axis these stay 0, all
            // corners collapse to one point, and none of the branches below changes a size.
            double centerFirst = 0;
            double centerSecond = 0;
            double widthFirst = 0;
            double widthSecond = 0;
    
            // view from the top. Rotation over the y-axis.
            if (sizeFirst == 1 && sizeSecond == 0 && sizeThird == 0) {
                // z.
                centerFirst = Transform.Translation.Z.Value;
                // A unit first component turns the plane of Z and Y, so those two sizes are the
                // ones rotated.
                widthFirst = Size.Z.Value;

                // y.
                centerSecond = Transform.Translation.Y.Value;
                widthSecond = Size.Y.Value;
            } // view from the side. Rotation over the x-axis.		
            else if (sizeFirst == 0 && sizeSecond == 1 && sizeThird == 0) { 
                // x.
                centerFirst = Transform.Translation.X.Value;
                // A unit second component turns the plane of X and Z.
                widthFirst = Size.X.Value;

                // z.
                centerSecond = Transform.Translation.Z.Value;
                widthSecond = Size.Z.Value;
            } // view from the front. Rotation over the z-axis.	
            else if (sizeFirst == 0 && sizeSecond == 0 && sizeThird == 1) { 
                // x.
                centerFirst = Transform.Translation.X.Value;
                // A unit third component turns the plane of X and Y.
                widthFirst = Size.X.Value;
                
                // y.
                centerSecond = Transform.Translation.Y.Value;
                widthSecond = Size.Y.Value;
            }

            /*
             * Cross rotation based on the general formula for a rotation over an object, but simplified for unitary vectors.
             * 
             * Given the rotation matrix (rowwise separated with ';') for a general rotation around an angle, q, over a vector V0.
             * R = [cos(q)+(1-cos(q))*Vx^2; (1-cos(q))*Vx*Vy-sin(q)*Vz; (1-cos(q))*Vx*Vz+sin(q)*Vy;
             *      (1-cos(q))*Vx*Vy+sin(q)*Vz; cos(q)+(1-cos(q))*Vy^2; (1-cos(q))*Vy*Vz-sin(q)*Vx;
             *      (1-cos(q))*Vx*Vz-sin(q)*Vy; (1-cos(q))*Vy*Vz+sin(q)*Vx; cos(q)+(1-cos(q))*Vz^2]
             * 
             * A check using the google online calculator for Quaternions rotations gives the same result.
             * https://quaternions.online/
             * 
             * That rotation matix simplified for an unitary vector, for example [1,0,0] we have
             * (1-cos(q))*1*0 = 0;  (1-cos(q))*1*0-sin(q)*0 = 0;  (1-cos(q))1*0+sin(q)*0 = 0;
             * (1-cos(q))*1*0+sin(q)*0 = 0; cos(q)+(1-cos(q))*0^2 = cos(q); (1-cos(q))*0*0-sin(q)*1 = -sin(q);
             * (1-cos(q))*1*0-sin(q)*0 = 0; (1-cos(q))*0*0+sin(q)*1= sin(q); cos(q)+(1-cos(q))*0^2 = cos(q)
             * 
             * R = [1; 0; 0; 0; cos(q); -sin(q); 0; sin(q); cos(q)]
             *                        _       _
             * new x        _ 1 0    0 _    | x |
             * new y    =     0 c -s     *  | y |
             * new z    _     0 s  c   _    | z |
             */

            // coordenates of the center referenced to the rotation axys.
            CBPair<double, double> center = new CBPair<double, double>(centerFirst, centerSecond);

            // Array of CBPair with the coordenates of the corners of the original square i.e. set and axis
            List<CBPair<double, double>> corners = new List<CBPair<double, double>>();
            // The four corners of the rectangle, each turned by the given degrees about its
            // center. At 90 degrees a 2 by 1 rectangle gives a 1 by 2 box; at 45 degrees a 2 by 2
            // square grows to about 2.83 by 2.83.
            double halfWidthFirst = widthFirst * 0.5;
            double halfWidthSecond = widthSecond * 0.5;
            corners.Add(NumericUtilities.RotatePair(center, new CBPair<double, double>(centerFirst - halfWidthFirst, centerSecond - halfWidthSecond), degrees));
            corners.Add(NumericUtilities.RotatePair(center, new CBPair<double, double>(centerFirst + halfWidthFirst, centerSecond - halfWidthSecond), degrees));
            corners.Add(NumericUtilities.RotatePair(center, new CBPair<double, double>(centerFirst + halfWidthFirst, centerSecond + halfWidthSecond), degrees));
            corners.Add(NumericUtilities.RotatePair(center, new CBPair<double, double>(centerFirst - halfWidthFirst, centerSecond + halfWidthSecond), degrees));
            // Both start at the first corner, so the min/max scan needs no sentinel values.
            CBPair<double, double> smallest = new CBPair<double, double>(corners[0].First, corners[0].Second);
            CBPair<double, double> greatest = new CBPair<double, double>(corners[0].First, corners[0].Second);

            // finding the dimensions of this element in the new square formed by the verteces that surround the rotation.
            foreach (CBPair<double, double> pair in corners) {
                smallest = new CBPair<double, double>(Math.Min(smallest.First, pair.First), Math.Min(smallest.Second, pair.Second));
                greatest = new CBPair<double, double>(Math.Max(greatest.First, pair.First), Math.Max(greatest.Second, pair.Second));
            }
            // view from the top. Rotation over the y-axis.
            if (sizeFirst == 1 && sizeSecond == 0 && sizeThird == 0) {                            
                
                // Only sizes change here. The center is the pivot, so Transform.Translation keeps
                // its value.
                Size.Z.Value = (greatest.First - smallest.First);

                Size.Y.Value = (greatest.Second - smallest.Second);
                    
            } else if (sizeFirst == 0 && sizeSecond == 1 && sizeThird == 0) { // view from the side. Rotation over the x-axis.                    
                
                Size.X.Value = (greatest.First - smallest.First);

                Size.Z.Value = (greatest.Second - smallest.Second);
                    
            } else if (sizeFirst == 0 && sizeSecond == 0 && sizeThird == 1) { // view from the front. Rotation over the z-axis.                    

                Size.X.Value = (greatest.First - smallest.First);

                Size.Y.Value = (greatest.Second - smallest.Second);
                    
            }   
        }
    }
}
