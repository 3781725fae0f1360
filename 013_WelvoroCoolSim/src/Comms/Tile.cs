/*
 * Models a flat floor tile in the room: a square plane whose open-area, make, model, power-assist,
 * rack and sensor-height properties are stored as named child comms. The constructor registers
 * those children with their defaults, and the typed accessors read them back by name. updateEngine
 * draws the tile as a filled grid, and repair keeps a free-standing tile clipped and snapped to
 * its room at floor level. Tiles inside a TileRow skip repair and cannot be selected on their own.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using Welvoro.Comm;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Singletons;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using System; 
namespace Welvoro.CoolSim.Comms
{
	public class Tile : GeometryOrgPlaneComm
	{
        /// <summary>
        /// Each accessor casts the child registered under its name in the constructor; the cast
        /// throws if that child is of another type.
        /// </summary>
        public DoubleComm PercentOpenArea
        {
            get
            {
                return (DoubleComm)this["Percent Open Area"];
            }
        }

        public StringComm Make
        {
            get
            {
                return (StringComm)this["Make"];
            }
        }

        public StringComm Model
        {
            get
            {
                return (StringComm)this["Model"];
            }
        }

                /// <summary>
                /// Reads the child named "Power Assist Tile"; here and in RackNo the accessor name
                /// differs from the key.
                /// </summary>
                public BoolComm AdaptiveTile
        {
            get
            {
                return (BoolComm)this["Power Assist Tile"];
            }

        }

        public StringComm RackNo
        {
            get
            {
                return (StringComm)this["Rack Number"];
            }

        }

        public StringComm Rackrow
        {
            get
            {
                return (StringComm)this["Rackrow"];
            }
        }

        public StringComm SensorHeight 
        {
            get
            {
                return (StringComm)this["Sensor Height"];
            }
        }
        /// <summary>
        /// Determines whether or not this object can be selected individually within the editor (with a mouse click)
        /// </summary>
        [Category("DocumentComm")]
        [Description("If true, this object can be individually selected.")]
        [StateProperty(FieldTypes.Boolean)]
        public override bool CanBeSelectedIndividually
        {
            get
            {
                // Selection is refused whenever the geometry parent is a TileRow, whatever the
                // base value says.
                return base.CanBeSelectedIndividually && !(this.GetGeometryParent(this.CurrentContext) is TileRow);
            }
            set
            {
                base.CanBeSelectedIndividually = value;
            }
        }

		public Tile()
		{
            // Off by default, so a new tile is not individually selectable until this is set.
            m_canBeSelectedIndividually = false;

            SmallIconResource = "tilesbtn.png";

			// Open area defaults to 25 and is limited to the range 0 to 100.
			Add(new DoubleComm()
			{
				Name = "Percent Open Area", Value = 25 ,
				RangeMin = 0.0, RangeMax = 100.0
			});
			
            Add("Make", new StringComm());
			Add("Model", new StringComm());

            Add("Power Assist Tile", new BoolComm(false));

            Add("Rackrow" , new StringComm(){Value = "Select"});

            Add("Rack Number" , new StringComm(){Value ="1"});

            Add("Sensor Height" , new StringComm(){Value="Top"});

			m_isGeometryCachingEnabled = true;

            IsParentableNode = true;
            IsParentableGeom = true;

            // Square footprint in X and Z, with zero height.
            Size.X.Value = 0.6096;
            Size.Y.Value = 0;
            Size.Z.Value = 0.6096;

        }
        
        private void Tile_OnTranslationChange(AxisDirection axis, double oldValue)
        {
            if (axis == AxisDirection.Y && oldValue == 0)
            {
                double currentLevel = this.Transform.Translation.Y.Value;
            }
        }

        /// <summary>
        /// Sets the X, Y and Z translation elements of this geometry.
        /// </summary>
        /// <param name="x">The X translation to assign to this geometry.</param>
        /// <param name="y">The Y translation to assign to this geometry.</param>
        /// <param name="z">The Z translation to assign to this geometry.</param>
        [LaunchableMethod("Geometry")]
        public override void SetTranslation(double x, double y, double z)
        {

            

            Transform.Translation.X.Value = x;
            // The y argument is ignored, so a tile always sits at Y 0.
            Transform.Translation.Y.Value = 0 ;
            Transform.Translation.Z.Value = z;

            InvalidateLocalGeometry(CurrentContext);
        }
        protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
        {
            if (!IsGeometryActive || IsEditing)
            {
                return;
            }


            GridObject go = new GridObject();
            go.Name = Name;
            go.Filled = true;

            if (IsGeometryVisible)
            {
                // Outline RGB comes from the palette's Tile Outline entry; the alpha ends up as
                // the tile's own Color alpha because that assignment comes last.
                ColorComm lineColors = CoolSimColors.Instance["Tile Outline"];
                double alpha = lineColors.A.Value;
                if (LineColor.A.Value > 0)
                {
                    alpha = LineColor.A.Value;
                }
                alpha = Color.A.Value;
                go.LineColor.Set(lineColors.R.Value,lineColors.G.Value,lineColors.B.Value,alpha);
            }

            if (IsGeometryVisible)
            {
                // An opaque tile colour (alpha exactly 1.0) takes the alpha of the palette's Tile
                // entry; this writes to the stored Color property, so the change outlasts this
                // draw.
                if (Color.A.Value == 1.0)
                {
                    Color.A.Value = CoolSimColors.Instance["Tile"].A.Value;
                }
                go.Color.Set(Color.R.Value, Color.G.Value, Color.B.Value, Color.A.Value);
            }

            go.SizeX = System.Convert.ToSingle(Size.X.Value);
            go.SizeZ = System.Convert.ToSingle(Size.Z.Value);

            // Spacing at 0.3333 of each side gives about three cells per side; for example, 0.6096
            // × 0.3333 ≈ 0.2032.
            go.SpacingX = 0.3333f * go.SizeX;
            go.SpacingZ = 0.3333f * go.SizeZ;

            CBTriple<double> visualOffset = new CBTriple<double>(0.0, 0.0, 0.0);
            var parent = GetGeometryParent(context);
            if (parent != null)
            {
                // The parent's visual offset is added to the tile's own translation; a tile
                // without a parent draws at its raw position.
                visualOffset = parent.GetVisualTranslationOffset(context);
            }

            go.Translation.Set(Transform.Translation.X.Value + visualOffset.First, Transform.Translation.Y.Value + visualOffset.Second, Transform.Translation.Z.Value + visualOffset.Third);

            go.TextFaces = AlignFaces.Top;

            this.CreateObject(go);
        }

		protected override void repair(Dictionary<string, object> data, ICommContext context)
		{
            // Inactive tiles and tiles in a TileRow skip all repair, including base.repair.
            if (!IsGeometryActive || GetGeometryParent(context) is TileRow)
            {
                return;
            }



            // The room comes from the nearest CoolSimDoc ancestor, or else from a geometry parent
            // looked up by id, if that parent is a Room.
            IContainerComm commDocument = GetNextCommParentByType("CoolSimDoc");
            Room room = null;
            if (commDocument is CoolSimDoc)
            {
                room = ((CoolSimDoc)commDocument).GetRoom();
            }
            else if (!string.IsNullOrEmpty(GeometryParent)) // But has geometry parent?
            {
                IGeometryComm parent = SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
                if (parent != null && parent is Room)
                {
                    room = (Room)parent;
                }
            }
            if (room != null && !(GetGeometryParent(context) is TileRow))
            {
                // Bounds are refreshed, the tile is clipped to every side of the room and then
                // snapped; Y is reset to 0 afterwards so neither step can lift it off the floor.
                this.GetBounds(context);
                CBTuple<DoubleTriple> roomBounds = room.GetRoomBounds(context);
                this.clipObject(roomBounds, ClipType.ClipAnySide, context);
                PerformSnap(context);
                  Transform.Translation.Y.Value = 0 ;


            }
            base.repair(data, context);
        }




        protected override List<string> getClassDefaultPropertyNames()
        {
            // Extends the base list with Make and Model.
            List<string> list = base.getClassDefaultPropertyNames();

            list.Add("Make");
            list.Add("Model");

            return list;
        }

	}
}
