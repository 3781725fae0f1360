/*
 * Represents a cylinder-shaped block whose placement, size and block type come from legacy Block
 * data, and which repair fits to its enclosing room. The constructor adds a Block Location integer
 * and sets the default list of available types. RefreshFromLegacy removes the block when it is
 * inactive or unnamed. Otherwise it copies color, radius, height and position from the Cylindrical
 * Block Module, chooses the cylinder axis, shifts the position by half the size along that axis,
 * and derives BlockType from Block Location. repair then uses BlockType and CylinderAxis to choose
 * room bounds, stretch Column blocks across them, snap and clip.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Base;
using WelvoroGraphics = Welvoro.Graphics.Base;

namespace Welvoro.CoolSim.Comms
{
    public class CylindricalBlock : GeometryCylinderComm, IBlock
    {
        /// <summary>
        /// These backing fields hold the four block attributes, which are exposed as text state
        /// properties.
        /// </summary>
        protected BlockTypes m_blockType;
        protected string m_availableBlockTypes;
        protected string m_makerName;
        protected string m_modelName;

        #region Attributes
        [System.ComponentModel.Category("Block")]
        [System.ComponentModel.Description("The maker of this model.")]        
        [StateProperty(FieldTypes.Text)]
        public virtual string MakerName
        {            
            get
            {
                return m_makerName;
            }
            set
            {
                this.m_makerName = value;
            }
        }

        [System.ComponentModel.Category("Block")]
        [System.ComponentModel.Description("The model of this Block.")]
        [StateProperty(FieldTypes.Text)]
        public virtual string ModelName
        {
            get
            {
                return m_modelName;
            }
            set
            {
                this.m_modelName = value;
            }
        }

        [System.ComponentModel.Category("Block")]
        [System.ComponentModel.Description("The types available to this block.")]
        [StateProperty(FieldTypes.Text)]
        public virtual string AvailableBlockTypes
        {
            get
            {
                return m_availableBlockTypes;
            }
            set
            {
                this.m_availableBlockTypes = value;
            }
        }

        [System.ComponentModel.Category("Block")]
        [System.ComponentModel.Description("The type of block.")]
        [StateProperty(FieldTypes.Text)]
        public virtual BlockTypes BlockType
        {
            get
            {
                return m_blockType;
            }
            set
            {
                this.m_blockType = value;
            }
        }

        /// <summary>
        /// Block Location comm on Map screen.
        /// </summary>
        public IntegerComm BlockLocation { get { return (IntegerComm)this["Block Location"]; } }
        #endregion

        #region Methods

        /// <summary>
        /// Constructor
        /// </summary>
        public CylindricalBlock() : base()
        {
            this.SmallIconResource = "Cylinder_Button_48x48.png";
            this.Add("Block Location", new IntegerComm());
            // The available types are kept as one comma-separated string, not as a parsed list.
            this.m_availableBlockTypes = "General,Plenum,Column,Ceiling,InRoom";
        }

        /// <summary>
        /// Refreshes the values in the .NET object using the legacy data.
        /// </summary>
        /// <param name="context">
        /// A <see cref="ICommContext"/>
        /// </param>
        [LaunchableMethod("Geometry")]
        public override void RefreshFromLegacy(ICommContext context)
        {
            // Archival items skip the existence check and the renaming, but still take geometry,
            // location and type below.
            if (IsArchivalItem == false)
            {
                this.IsGeometryActive = ((BoolComm)Legacy["Block Existence Flag"]).Value;
                this.IsGeometryVisible = ((BoolComm)Legacy["Block Visibility Flag"]).Value;
                string BlockName = ((StringComm)Legacy["Block Name"]).Value;
                // An inactive or unnamed block is detached from its container and from any
                // geometry parent, and is recycled only in debug mode. It then returns before the
                // base refresh.
                if (!IsGeometryActive || String.IsNullOrEmpty(BlockName))
                {
                    RemoveFromParent();
                    if (!string.IsNullOrEmpty(GeometryParent))
                    {
                        GetGeometryParent(context).RemoveChildGeometry(GUID);
                        this.GeometryParent = "";
                    }

                    if (context.CurrentMainApplication.IsRunningInDebugMode(context))
                    {
                        context.CurrentMainApplication.GetRecycleLibrary().RecycleObject(this, context);
                    }

                    return;
                }
                // Keeps the legacy name unless a sibling already uses it, in which case the parent
                // supplies the next free name.
                this.Name = String.IsNullOrEmpty(BlockName) ? Parent.GetNextAvailableName(getCommonName()) : (Parent.Contains(BlockName) ? Parent.GetNextAvailableName(BlockName) : BlockName);
            }
                Color.R.Value = ((ColorComm)Legacy["Block Color"]).R.Value;
                Color.G.Value = ((ColorComm)Legacy["Block Color"]).G.Value;
                Color.B.Value = ((ColorComm)Legacy["Block Color"]).B.Value;
                Color.A.Value = ((ColorComm)Legacy["Block Color"]).A.Value;
                // Radius, height, position and orientation are read from this nested legacy
                // container rather than from the top-level legacy fields.
                IContainerComm CylindricalBlockModule = (IContainerComm)Legacy["Cylindrical Block Module"];




                CylinderRadius.Value = ((DoubleComm)CylindricalBlockModule["Cylinder Radius"]).Value;
                CylinderHeight.Value = ((DoubleComm)CylindricalBlockModule["Cylinder Height"]).Value;

                Transform.Translation.X.Value = ((DoubleComm)CylindricalBlockModule["Cylinder X Center Position"]).Value;
                Transform.Translation.Y.Value = ((DoubleComm)CylindricalBlockModule["Cylinder Y Center Position"]).Value;
                Transform.Translation.Z.Value = ((DoubleComm)CylindricalBlockModule["Cylinder Z Center Position"]).Value;

                // A vertical cylinder runs along Y. Otherwise Normal Plane 0 selects Z and 1
                // selects X, and any other value throws, which aborts the refresh.
                if (((BoolComm)CylindricalBlockModule["Cylinder Vertical Flag"]).Value)
                {
                    CylinderAxis = AxisDirection.Y;
                }
                else
                {
                    switch (((IntegerComm)CylindricalBlockModule["Cylinder Normal Plane"]).Value)
                    {
                        case 0: CylinderAxis = AxisDirection.Z; break;
                        case 1: CylinderAxis = AxisDirection.X; break;
                        default: throw new NotImplementedException();
                    }
                }

                // updateSize runs first because the shift below reads Size along the chosen axis.
                updateSize(context);
                switch (CylinderAxis)
                {
                    // Moves the position half a size along the axis. For example, a Y-axis
                    // cylinder at legacy Y 1.0 with Size.Y 3.0 ends at Y 2.5.
                    case AxisDirection.X: Transform.Translation.X.Value += 0.5 * Size.X.Value; break;
                    case AxisDirection.Y: Transform.Translation.Y.Value += 0.5 * Size.Y.Value; break;
                    case AxisDirection.Z: Transform.Translation.Z.Value += 0.5 * Size.Z.Value; break;
                }

            // Runs for archival items too, so BlockType is always derived from the current legacy
            // Block Location.
            BlockLocation.Value = ((IntegerComm)Legacy["Block Location"]).Value;

            BlockType = BlockUtilities.ConvertBlockType(this, BlockLocation.Value);

            base.RefreshFromLegacy(context);
        }

        protected override void repair(Dictionary<string, object> data, ICommContext context)
        {
            // Inactive blocks are left untouched.
            if (!IsGeometryActive) return;

            // The room comes from the nearest CoolSimDoc ancestor, or failing that from a
            // GeometryParent GUID that resolves to a Room.
            IContainerComm DocParent = this.GetNextCommParentByType("CoolSimDoc");
            Room parRoom = null;
            if(DocParent is CoolSimDoc)
            {
                parRoom = ((CoolSimDoc)DocParent).GetRoom();
            }
            else
            {
                if (!string.IsNullOrEmpty(GeometryParent))
                {
                    IGeometryComm parComm = SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
                    if (parComm != null && (parComm is Room))
                    {
                        parRoom = (Room)parComm;
                    }
                }
            }
            // Without a room there is nothing to fit to, so no height change, snapping or clipping
            // happens.
            if (parRoom == null) return;

            CBTuple<DoubleTriple> boundsFromDoc = parRoom.GetRoomBounds(context);

            // Non-General upright cylinders first take the room's height, divided by the Y scale.
            // For example, room Y from 0 to 3 with scale 1 gives a height of 3.
            if ((BlockType != BlockTypes.General) && (CylinderAxis == AxisDirection.Y))
            {
                CylinderHeight.Value = Size.Y.Value = (boundsFromDoc.Second.Y - boundsFromDoc.First.Y)/Transform.Scale.Y.Value;
            }

            // Chooses the bounds that the final clip uses; Column and InRoom also change the
            // geometry here.
            switch (BlockType)
                {
                    // General blocks are clipped to the room's overall bounds.
                    case BlockTypes.General:
                        boundsFromDoc = parRoom.GetAllBounds(context);
                        break;
                // Plenum blocks are clipped to the plenum supply bounds.
                case BlockTypes.Plenum:
                        boundsFromDoc = parRoom.GetPlenumSupplyBounds(context);
                        break;
                // Column blocks span the overall bounds along their axis and are centered in them.
                // This replaces the room-height value set above for vertical columns.
                case BlockTypes.Column:
                        boundsFromDoc = parRoom.GetAllBounds(context);
                        switch (CylinderAxis)
                        {
                            case AxisDirection.X:
                                // A zero X scale is reset to 1 before it is used as a divisor.
                                if(Transform.Scale.X.Value == 0)
                                {
                                    Transform.Scale.X.Value = 1;
                                }
                                // Example: bounds X from -1 to 9 with scale 2 give a length of 5,
                                // centered at X 4.
                                CylinderHeight.Value = Size.X.Value = (boundsFromDoc.Second.X - boundsFromDoc.First.X)/Transform.Scale.X.Value;
                                Transform.Translation.X.Value = (boundsFromDoc.First.X + boundsFromDoc.Second.X)*0.5;
                                break;
                            case AxisDirection.Y:
                                CylinderHeight.Value = Size.Y.Value = (boundsFromDoc.Second.Y - boundsFromDoc.First.Y) / Transform.Scale.Y.Value;
                                Transform.Translation.Y.Value = (boundsFromDoc.First.Y + boundsFromDoc.Second.Y) * 0.5;
                                break;
                            case AxisDirection.Z:
                                CylinderHeight.Value = Size.Z.Value = (boundsFromDoc.Second.Z - boundsFromDoc.First.Z) / Transform.Scale.Z.Value;
                                Transform.Translation.Z.Value = (boundsFromDoc.First.Z + boundsFromDoc.Second.Z) * 0.5;
                                break;
                            default:
                                break;
                        }
                        break;
                // Ceiling blocks are clipped to the ceiling return bounds.
                case BlockTypes.Ceiling:
                    boundsFromDoc = parRoom.GetCeilingReturnBounds(context);
                    break;
                case BlockTypes.InRoom:
                    boundsFromDoc = parRoom.GetRoomBounds(context);
                    // An upright cylinder, as high as the room above, stands on the floor.
                    if (CylinderAxis == AxisDirection.Y)
                    {
                        // Example: floor Y 0, height 3 and scale 1 put the center at Y 1.5.
                        Transform.Translation.Y.Value = boundsFromDoc.First.Y + CylinderHeight.Value * Transform.Scale.Y.Value * 0.5;
                    }
                    break;
                default:
                    // Block types not listed above use the room's own bounds.
                    boundsFromDoc = parRoom.GetBounds(context);
                    break;
            }
            
            // Snapping happens before clipping, so the clip acts on the snapped position, using
            // the bounds chosen above.
            this.PerformSnap(context);
            this.clipObject(boundsFromDoc, Welvoro.Comm.Graphics.Geometry.ClipType.ClipAnySide, context);
            }
        #endregion
    }
}
