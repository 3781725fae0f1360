/*
 * Defines a polygon-based extruded block that lives inside a room and keeps itself fitted to the
 * room's bounds. When the block is repaired, it finds its room and, for every type except General,
 * stretches along its extrusion axis to the room's full extent. It then snaps its low corner,
 * clips itself to the bounds chosen for its BlockType, and refreshes the number format of its
 * vertex lists from preferences. Bounds come from the 2D absolute vertices plus the translation
 * and size on the extrusion axis. Snapping and moving both work by shifting Transform.Translation,
 * so the vertex lists must be recomputed after each change.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Extensions;


namespace Welvoro.CoolSim.Comms
{
	/// <summary>
	/// Carries maker, model and type text alongside the inherited polygon geometry. Two child comms
	/// added in the constructor back the BlockLocation and NumberOfVertices properties.
	/// </summary>
	public class CoolSimPolygonBlock : GeometryPolygonComm, IBlock
	{
		#region Protected member variables
		/// <summary>
		/// Picks which room bounds repair clips against, and whether repair first stretches the
		/// block along its extrusion axis.
		/// </summary>
		protected BlockTypes m_blockType;
		protected string m_availableBlockTypes;
		protected string m_makerName;
		protected string m_modelName;
		#endregion

		#region Public Properties
		/// <summary>
		/// The four Block-category properties are plain field accessors; the StateProperty
		/// attribute marks each one as a text state field.
		/// </summary>
		[System.ComponentModel.Category("Block")]
		[System.ComponentModel.Description("The maker of this model.")]
		[StateProperty(FieldTypes.Text)]
		public virtual string MakerName
		{
			get
			{
				return ( m_makerName );
			}
			set
			{
				m_makerName = value;
			}
		}
		[System.ComponentModel.Category("Block")]
		[System.ComponentModel.Description("The model of this Block.")]
		[StateProperty(FieldTypes.Text)]
		public virtual string ModelName
		{
			get
			{
				return ( m_modelName );
			}
			set
			{
				m_modelName = value;
			}
		}
		[System.ComponentModel.Category("Block")]
		[System.ComponentModel.Description("The types available to this block.")]
		[StateProperty(FieldTypes.Text)]
		public virtual string AvailableBlockTypes
		{
			get
			{
				return ( m_availableBlockTypes );
			}
			set
			{
				m_availableBlockTypes = value;
			}
		}
		[System.ComponentModel.Category("Block")]
		[System.ComponentModel.Description("The type of block.")]
		[StateProperty(FieldTypes.Text)]
		public virtual BlockTypes BlockType
		{
			get
			{
				return ( m_blockType );
			}
			set
			{
				m_blockType = value;
			}
		}
		/// <summary>
		/// Looks the child up by the exact name given in the constructor, so renaming either side
		/// breaks this cast lookup.
		/// </summary>
		public IntegerComm BlockLocation
		{
			get
			{
				return ( (IntegerComm)this["Block Location"] );
			}
		}
		public virtual IntegerComm NumberOfVertices
		{
			get
			{
				return ( (IntegerComm)this["NumberOfVertices"] );
			}
		}
		#endregion

		#region Constructors
		public CoolSimPolygonBlock():
		base()
		{
			this.Add( "Block Location", new IntegerComm() );
			// RangeMin of 3 matches the vertex count GetBounds needs before it produces any
			// bounds.
			this.Add( new IntegerComm() {Name = "NumberOfVertices", RangeMin = 3} );

			// A comma-separated list whose entries match the BlockTypes cases handled in repair.
			this.m_availableBlockTypes = "General,Plenum,Column,Ceiling,InRoom";
		}
		#endregion

		#region IBlock Interface
		public virtual void RefreshCache ( ICommContext context )
		{

		}
		#endregion

		#region Overrides

		/// <summary>
		///  We would like to have the extrusion axis be fixed but in 4.2 these weren't stored
		///  This was causing issues with block shrinking when being reconstructed after dragging geometry
		///  in 4.2 the clipObject was using the extrusion length value, which was wrong based on the 
		///  extrusion axis.
		/// </summary>
		protected override void repair(Dictionary<string, object> data, ICommContext context)
		{
			// Blocks whose geometry is inactive are left as loaded.
			if (!this.IsGeometryActive)
				return;
			// Finds the room in order: through the enclosing CoolSimDoc, then through the
			// GeometryParent id if that resolves to a Room, then through the context's "Room"
			// object.
			ICommBase cob = this.GetNextCommParentByType("CoolSimDoc");
			Room room = null;
			if (cob is CoolSimDoc)
			{
				room = ((CoolSimDoc)cob).GetRoom(); //this addresses the problem of deep cloning when the room isn't the current room
			}
			else if (!String.IsNullOrEmpty(this.GeometryParent))
			{
				IGeometryComm igc = SearchManager.Instance.GetGuidById<IGeometryComm>(this.GeometryParent, context);
				if (igc != null)
				{
					if (igc is Room)
						room = (Room)igc;
				}
			}

			// handle deep cloning
			if (room == null && context.GetObject("Room") != null)
			{
				room = (Room)context.GetObject("Room");
			}
			UpdateVertices(context);

			// The vertices are still refreshed above before a block without a room is abandoned.
			if (room == null)
				return; // we lost our parent

			UpdateVertices(context);


			updateSize(context);

			// Clip will return the bounds in Absolute terms
			CBTuple<DoubleTriple> newbounds = room.GetRoomBounds(context);
			// Only non-General blocks are stretched to the room's full bounds along the extrusion
			// axis before clipping. For example, with a Z axis and all-bounds z from 0 to 3,
			// Size.Z and ExtrusionLength become 3 and Translation.Z becomes 1.5.
			if (BlockType != BlockTypes.General)
			{
				newbounds = room.GetAllBounds(context);
				switch (ExtrusionAxis)
				{
					case AxisDirection.X:
					case AxisDirection.NegativeX:
						Size.X.Value = newbounds.Second.X - newbounds.First.X;
						ExtrusionLength.Value = Size.X.Value;
						Transform.Translation.X.Value = newbounds.First.X + (Size.X.Value * 0.5);
						break;
					case AxisDirection.Y:
					case AxisDirection.NegativeY:
						Size.Y.Value = newbounds.Second.Y - newbounds.First.Y;
						ExtrusionLength.Value = Size.Y.Value;
						Transform.Translation.Y.Value = newbounds.First.Y + (Size.Y.Value * 0.5);
						break;
					case AxisDirection.Z:
					case AxisDirection.NegativeZ:
						Size.Z.Value = newbounds.Second.Z - newbounds.First.Z;
						ExtrusionLength.Value = Size.Z.Value;
						Transform.Translation.Z.Value = newbounds.First.Z + (Size.Z.Value * 0.5);
						break;
				}

			}


			CBTuple<DoubleTriple> bounds;
			// Column uses the same all-bounds box as General. Any type not listed falls back to
			// the room's own GetBounds.
			switch (BlockType)
			{
				case BlockTypes.General:
					bounds = room.GetAllBounds(context);
					break;
				case BlockTypes.Plenum:
					bounds = room.GetPlenumSupplyBounds(context);
					break;
				case BlockTypes.Column:
					bounds = room.GetAllBounds(context);
					break;
				case BlockTypes.Ceiling:
					bounds = room.GetCeilingReturnBounds(context);
					break;
				case BlockTypes.InRoom:
					bounds = room.GetRoomBounds(context);
					break;
				default:
					bounds = room.GetBounds(context);
					break;

			}

			// Snapping moves the translation, so the vertices are refreshed before clipping reads
			// the absolute bounds.
			PerformSnap(context);
			UpdateVertices(context);
			// Use current geometry to clip

			clipObject(bounds, ClipType.KeepSize, context);

			UpdateVertices(context);

			// update the extrusion length
			updateExtrusionFromSize(context);

			IPreferencesComm pd =
				(IPreferencesComm)(((IContainerComm)context.CurrentMainApplication)["Preferences"]);
			// The format is applied only when the Significant Digits preference exists. For
			// example, uppercase on with 6 digits gives "G6" for all three vertex lists.
			if(pd != null && pd.HasPreference("General/Number Format", "Significant Digits", context))
			{
				bool upper = pd.GetPreferenceAsBool("General/Number Format", "Use Uppercase Letters", context);
				int digits = pd.GetPreferenceAsInt("General/Number Format", "Significant Digits", context);
				Vertices.FormatString = string.Format("{0}{1}", upper ? "G" : "g", digits);
				AbsoluteVertices.FormatString = string.Format("{0}{1}", upper ? "G" : "g", digits);
				NormalizedVertices.FormatString = string.Format("{0}{1}", upper ? "G" : "g", digits);
			}
		}
		/// <summary>
		/// Setting the translation alone leaves the vertex lists stale, so they are rebuilt with
		/// the current context.
		/// </summary>
		[LaunchableMethod("Geometry")]
		public override void SetTranslation(double x, double y, double z)
		{

			Transform.Translation.X.Value = x;
			Transform.Translation.Y.Value = y;
			Transform.Translation.Z.Value = z;

			UpdateVertices ( CurrentContext );

		}
		public override CBTuple<DoubleTriple> GetBounds(ICommContext context)
		{
			return GetBounds(AbsoluteVertices, context);
		}
		/// <summary>
		/// The polygon's X and Y values are mapped onto the two axes other than the extrusion axis.
		/// The span along the extrusion axis is Translation ± Size/2. For example, with an X axis,
		/// Translation.X 5 and Size.X 2, the X range is 4 to 6, and the pair X and Y values become
		/// the Y and Z ranges. With fewer than three vertices, an unset tuple is returned.
		/// </summary>
		private CBTuple<DoubleTriple> GetBounds(PairCommListComm vertices, ICommContext context)
		{
			CBTuple<DoubleTriple> elementBounds = new CBTuple<DoubleTriple>();

			//this will only be true if the polygon has been added to, not built yet
			if (vertices.Count > 2)
			{
				double _xMin = Double.MaxValue;
				double _xMax = Double.MinValue;
				double _yMin = Double.MaxValue;
				double _yMax = Double.MinValue;

				foreach (PairComm pc in vertices)
				{
					if (pc.X.Value > _xMax) _xMax = pc.X.Value;
					if (pc.X.Value < _xMin) _xMin = pc.X.Value;
					if (pc.Y.Value > _yMax) _yMax = pc.Y.Value;
					if (pc.Y.Value < _yMin) _yMin = pc.Y.Value;
				}
				switch (this.ExtrusionAxis)
				{
					case AxisDirection.X:
					case AxisDirection.NegativeX:
						DoubleTriple xAxisMinCorner = new DoubleTriple(Transform.Translation.X.Value - Size.X.Value * 0.5, _xMin, _yMin);
						DoubleTriple xAxisMaxCorner = new DoubleTriple(xAxisMinCorner.X + Size.X.Value, _xMax, _yMax);
						elementBounds.First = xAxisMinCorner;
						elementBounds.Second = xAxisMaxCorner;
						break;
					case AxisDirection.Y:
					case AxisDirection.NegativeY:
						DoubleTriple yAxisMinCorner = new DoubleTriple(_xMin, Transform.Translation.Y.Value - Size.Y.Value * 0.5, _yMin);
						DoubleTriple yAxisMaxCorner = new DoubleTriple(_xMax, yAxisMinCorner.Y + Size.Y.Value, _yMax);
						elementBounds.First = yAxisMinCorner;
						elementBounds.Second = yAxisMaxCorner;
						break;
					case AxisDirection.Z:
					case AxisDirection.NegativeZ:
						DoubleTriple zAxisMinCorner = new DoubleTriple(_xMin, _yMin, Transform.Translation.Z.Value - Size.Z.Value * 0.5);
						DoubleTriple zAxisMaxCorner = new DoubleTriple(_xMax, _yMax, zAxisMinCorner.Z + Size.Z.Value);
						elementBounds.First = zAxisMinCorner;
						elementBounds.Second = zAxisMaxCorner;
						break;

				}

			}

			return elementBounds;
		}
		/// <summary>
		/// Fits the block to the corners, which are in absolute terms. DontClipOrMove leaves the block
		/// untouched. KeepSize first slides the block inside the corners and only shrinks it when
		/// it is larger than the corners. ClipAnySide replaces the block with the intersection box and
		/// centres it on all three axes.
		/// </summary>
		protected override void clipObject(CBTuple<DoubleTriple> corners, ClipType clip, ICommContext context)
		{
			// When a model is created the clip type is DontClipOrMove and for others it is KeepSize
			if (clip == ClipType.DontClipOrMove)
				return;

			// The intersection box is computed up front but used only by ClipAnySide.
			CBTuple<DoubleTriple> mycorners = GetBounds(AbsoluteVertices, context);
			CBTuple<DoubleTriple> fencecorners = NumericUtilities.GetInnerIntersectionBoundingBox(mycorners, corners);
			switch (clip)
			{
				case ClipType.KeepSize:
					// Each axis is handled the same way: push the low side up and carry the high
					// side with it, then pull the high side down. The low side follows unless that
					// would cross the lower limit, which shrinks the block. For example, block
					// 0..12 within 1..10 becomes 1..13, then 1..10.
					if (mycorners.First.X < corners.First.X)
					{
						double _moveright = corners.First.X - mycorners.First.X;
						mycorners.First.X = corners.First.X;
						mycorners.Second.X += _moveright;
					}
					if (mycorners.Second.X > corners.Second.X)
					{
						double _moveright = mycorners.Second.X - corners.Second.X;
						mycorners.Second.X = corners.Second.X;
						if (mycorners.First.X - _moveright < corners.First.X)
						{
							mycorners.First.X = corners.First.X;
						}
						else
						{
							mycorners.First.X -= _moveright;
						}
					}
					if (mycorners.First.Y < corners.First.Y)
					{
						double _moveright = corners.First.Y  - mycorners.First.Y;
						mycorners.First.Y = corners.First.Y;
						mycorners.Second.Y += _moveright;
					}
					if (mycorners.Second.Y > corners.Second.Y)
					{
						double _moveright = mycorners.Second.Y - corners.Second.Y;
						mycorners.Second.Y = corners.Second.Y;
						if (mycorners.First.Y - _moveright < corners.First.Y)
						{
							mycorners.First.Y = corners.First.Y;
						}
						else
						{
							mycorners.First.Y -= _moveright;
						}
					}
					if (mycorners.First.Z < corners.First.Z)
					{
						double _moveright = corners.First.Z - mycorners.First.Z;
						mycorners.First.Z = corners.First.Z;
						mycorners.Second.Z += _moveright;
					}
					if (mycorners.Second.Z > corners.Second.Z)
					{
						double _moveright = mycorners.Second.Z - corners.Second.Z;
						mycorners.Second.Z = corners.Second.Z;
						if (mycorners.First.Z - _moveright < corners.First.Z)
						{
							mycorners.First.Z = corners.First.Z;
						}
						else
						{
							mycorners.First.Z -= _moveright;
						}
					}

					// Size is rewritten only when the clipped span differs from it exactly.
					if(mycorners.Second.X - mycorners.First.X != Size.X.Value)
						Size.X.Value = mycorners.Second.X - mycorners.First.X;
					if(mycorners.Second.Y - mycorners.First.Y != Size.Y.Value)
						Size.Y.Value = mycorners.Second.Y - mycorners.First.Y;
					if(mycorners.Second.Z - mycorners.First.Z != Size.Z.Value)
						Size.Z.Value = mycorners.Second.Z - mycorners.First.Z;

					// Center the object along the extrusion axis
					CBTuple<DoubleTriple> box = GetBounds(Vertices, context);
					switch (ExtrusionAxis)
					{
						case AxisDirection.X:
						case AxisDirection.NegativeX:
							// Extrusion length is the size without the scale on that axis, which
							// updateSize multiplies back in.
							ExtrusionLength.Value = Size.X.Value / Transform.Scale.X.Value;
							Transform.Translation.X.Value = mycorners.First.X + (Size.X.Value * 0.5);
							Transform.Translation.Y.Value = mycorners.First.Y - box.First.Y;
							Transform.Translation.Z.Value = mycorners.First.Z - box.First.Z;
							break;
						case AxisDirection.Y:
						case AxisDirection.NegativeY:
							ExtrusionLength.Value = Size.Y.Value / Transform.Scale.Y.Value;
							Transform.Translation.X.Value = mycorners.First.X - box.First.X;
							Transform.Translation.Y.Value = mycorners.First.Y + (Size.Y.Value * 0.5);
							Transform.Translation.Z.Value = mycorners.First.Z - box.First.Z;
							break;
						case AxisDirection.Z:
						case AxisDirection.NegativeZ:
							ExtrusionLength.Value = Size.Z.Value / Transform.Scale.Z.Value;
							Transform.Translation.X.Value = mycorners.First.X - box.First.X;
							Transform.Translation.Y.Value = mycorners.First.Y - box.First.Y;
							Transform.Translation.Z.Value = mycorners.First.Z + (Size.Z.Value * 0.5);
							break;
					}

					break;
				// The block becomes the intersection of its own bounds and the corners, centred on
				// each axis.
				case ClipType.ClipAnySide:
					Size.X.Value = fencecorners.Second.X - fencecorners.First.X;
					Size.Y.Value = fencecorners.Second.Y - fencecorners.First.Y;
					Size.Z.Value = fencecorners.Second.Z - fencecorners.First.Z;
					Transform.Translation.X.Value = fencecorners.First.X + (Size.X.Value * 0.5);
					Transform.Translation.Y.Value = fencecorners.First.Y + (Size.Y.Value * 0.5);
					Transform.Translation.Z.Value = fencecorners.First.Z + (Size.Z.Value * 0.5);

					break;
				default:
					break;
			}
		}
		protected virtual PairComm getAbsoluteOffset(ICommContext context)
		{
			PairComm aoff = new PairComm();

			return aoff;
		}

		/// <summary>
		/// Numbers the vertices from 1 and writes each X,Y pair to the debug output.
		/// </summary>
		public void PrintVerts(ICommContext context)
		{
			int count = 1;

			foreach (PairComm pc in this.Vertices)
			{
				DebugOut(String.Format("{0}:{1},{2}", count++, pc.X.Value, pc.Y.Value));
			}

		}
		#endregion

		/// <summary>
		/// Adds NumberOfVertices to the inherited default property list. The test list below gains
		/// BlockType in the same way.
		/// </summary>
		protected override List<string> getClassDefaultPropertyNames ( )
		{
			List<string> s = base.getClassDefaultPropertyNames ( );
			s.Add("NumberOfVertices" );
			return ( s );
		}

		protected override List<string> getClassDefaultTestPropertyNames ( )
		{
			List<string> s = base.getClassDefaultTestPropertyNames();
			s.Add("BlockType" );
			return ( s );
		}


		public override void UpdateEngine ( ICommContext context, bool recurse )
		{
			base.UpdateEngine( context,recurse );
		}

		#region Protected Methods
		protected override void peformSnap(ICommContext context)
		{
			double x = this.Transform.Translation.X.Value;
			double y = this.Transform.Translation.Y.Value;
			double z= this.Transform.Translation.Z.Value;
			double sx = this.Size.X.Value;
			double sy = this.Size.Y.Value;
			double sz = this.Size.Z.Value;

			// Only the low corner of the absolute bounds is snapped. The block is moved only when
			// the snapped corner differs exactly on some coordinate.
			CBTuple<DoubleTriple> box = GetBounds(this.AbsoluteVertices, context);
			CBTriple<double> lowCorner = new CBTriple<double>( box.First.X, box.First.Y, box.First.Z);
			CBTriple<double> snapCorner = GetSnapPosition(lowCorner, true, context);
			if (snapCorner.First != box.First.First || snapCorner.Second != box.First.Second || snapCorner.Third != box.First.Third)
				MoveOject(snapCorner, context);
		}

		/// <summary>
		/// Shifts the translation so the current low corner lands on the given low corner, skipping
		/// any axis whose difference is within the CompareIsClose tolerance. For example, a current
		/// x of 2.3 and a target of 2.0 reduce Translation.X by 0.3.
		/// </summary>
		public override bool MoveOject(CBTriple<double> lowcorner, ICommContext context)
		{
			CBTuple<DoubleTriple> box = GetBounds(AbsoluteVertices, context);
			CBTriple<double> currentCornerLow = new CBTriple<double>( box.First.X, box.First.Y, box.First.Z);
			double fx = currentCornerLow.First;
			double tx = lowcorner.First;
			double fy = currentCornerLow.Second;
			double ty = lowcorner.Second;
			double fz = currentCornerLow.Third;
			double tz = lowcorner.Third;
			bool moveit = false;
			if (!NumericUtilities.CompareIsClose(fx, tx))
			{
				double diff = fx - tx;
				Transform.Translation.X.Value -= diff;
				moveit = true;
			}
			if (!NumericUtilities.CompareIsClose(fy, ty))
			{
				double diff = fy - ty;
				Transform.Translation.Y.Value -= diff;
				moveit = true;
			}
			if (!NumericUtilities.CompareIsClose(fz, tz))
			{
				double diff = fz - tz;
				Transform.Translation.Z.Value -= diff;
				moveit = true;
			}
			// The change notice receives the bounds from before the move. It fires only if some
			// axis moved, and the return value reports the same.
			if (moveit)
				this.positionOrSizeHasChanged(box, context);
			return moveit;
		}
		#endregion
	}
}
