/*
 * Models an extruded regular polygon block whose shape comes from an edge length and a vertex
 * count. RefreshFromLegacy copies flags, name, color, size and start point from the Legacy
 * container. It removes the block instead if the legacy data marks it inactive or unnamed.
 * RefreshCache derives the angles, apothem and circumradius that the vertex builders read. It must
 * run before the translation is moved to the polygon center and before vertices are built. Local
 * vertices feed both the rotated normalized list and the absolute list, which is offset by the X/Z
 * translation.
 */
namespace Welvoro.CoolSim.Comms
{
	using System;
	using System.Collections.Generic;
	using Welvoro.Comm.Atoms;
	using Welvoro.Comm.AtomLists;
	using Welvoro.Comm.Base;
	using Welvoro.Comm.Containers;
	using Welvoro.Comm.Context;
	using Welvoro.Graphics.Interfaces;

	public class RegularPolygonBlock : CoolSimPolygonBlock
	{
		/// <summary>
		/// Filled by RefreshCache: the central angle per vertex, half of it, half an edge, the
		/// apothem and the circumradius.
		/// </summary>
		private double m_angle = default(double);
		private double m_half_angle = default(double);
		private double m_center_offset_x = default(double);
		private double m_center_offset_z = default(double);
		private double m_radius = default(double);

		public virtual DoubleComm EdgeLength
		{
			get { return (DoubleComm)this["Edge Length"]; }
		}

		public virtual TripletComm Direction
		{
			get { return (TripletComm)this["Direction"]; }
		}

		// **********************************************************************
		public RegularPolygonBlock() : base()
		{
			SmallIconResource = "blocksregularbtn.png";

			// A new block defaults to a pentagon.
			NumberOfVertices.Value = 5;

			Add(new DoubleComm() { Name = "Edge Length", Quantity = "Length", Description = "The length of one edge of polygon face.", Value = 1.0 });
			Add("Direction", new TripletComm());
		}

		// **********************************************************************
		[LaunchableMethod("Geometry")]
		public override void RefreshFromLegacy(ICommContext context)
		{
			// Archival items skip the flag and name updates but still copy color, size and
			// position.
			if (!IsArchivalItem)
			{
				IsGeometryActive = ((BoolComm)Legacy["Block Existence Flag"]).Value;
				IsGeometryVisible = ((BoolComm)Legacy["Block Visibility Flag"]).Value;
				string block_name = ((StringComm)Legacy["Block Name"]).Value;

				if (!IsGeometryActive || String.IsNullOrEmpty(block_name))
				{
					// Inactive or unnamed blocks are detached from their parent and geometry
					// parent, recycled in debug mode, and nothing else is copied.
					RemoveFromParent();

					if (!String.IsNullOrEmpty(GeometryParent))
					{
						GetGeometryParent(context).RemoveChildGeometry(GUID);
						GeometryParent = "";
					}

					if (context.CurrentMainApplication.IsRunningInDebugMode(context))
						context.CurrentMainApplication.GetRecycleLibrary().RecycleObject(this, context);

					return;
				}

				// If the legacy name is already taken in the parent, the next available name
				// derived from it is used.
				Name = String.IsNullOrEmpty(block_name) ? Parent.GetNextAvailableName(getCommonName()) : Parent.Contains(block_name) ? Parent.GetNextAvailableName(block_name) : block_name;
			}

			Color.R.Value = ((ColorComm)Legacy["Block Color"]).R.Value;
			Color.G.Value = ((ColorComm)Legacy["Block Color"]).G.Value;
			Color.B.Value = ((ColorComm)Legacy["Block Color"]).B.Value;
			Color.A.Value = ((ColorComm)Legacy["Block Color"]).A.Value;

			IContainerComm polygon_data = (IContainerComm)((IContainerComm)Legacy["Polygon Block Module"])["reg"];

			((DoubleComm)this["Edge Length"]).Value = ((DoubleComm)polygon_data["Reg Polygon Edge Length"]).Value;

			// The legacy count is stored as a double; Convert.ToInt32 rounds it to the nearest
			// integer rather than truncating.
			NumberOfVertices.Value = Convert.ToInt32(((DoubleComm)polygon_data["Reg Polygon Number of Vertices"]).Value);
			ExtrusionLength.Value = ((DoubleComm)polygon_data["Reg Polygon Height"]).Value;

			Transform.Translation.X.Value = ((DoubleComm)polygon_data["Reg Polygon Start X"]).Value;
			Transform.Translation.Y.Value = ((DoubleComm)polygon_data["Reg Polygon Start Y"]).Value;
			Transform.Translation.Z.Value = ((DoubleComm)polygon_data["Reg Polygon Start Z"]).Value;

			BlockLocation.Value = ((IntegerComm)Legacy["Block Location"]).Value;
			BlockType = BlockUtilities.ConvertBlockType(this, BlockLocation.Value);

			// Refreshed here because the center offsets below depend on the new edge length and
			// vertex count.
			RefreshCache(context);

			// Moves the translation from the legacy start point to the polygon center: half an
			// edge in X, the apothem in Z, and half the extrusion height in Y.
			Transform.Translation.X.Value += m_center_offset_x;
			Transform.Translation.Y.Value += 0.5 * ExtrusionLength.Value;
			Transform.Translation.Z.Value += m_center_offset_z;

			UpdateNormalizedVertices(context);
			UpdateAbsoluteVertices(context);

			base.RefreshFromLegacy(context);
		}

		// **********************************************************************
		protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
		{
			// Only active geometry rebuilds its vertices and size before the base update.
			if (IsGeometryActive)
			{
				UpdateVertices(context);
				updateSize(context);
			}

			// The engine parameter is passed on to the base.
			base.updateEngine(engine, context);
		}

		// **********************************************************************
		#region Vertices
		public override void RefreshCache(ICommContext context)
		{
			m_angle = 2.0 * Math.PI / Convert.ToDouble(NumberOfVertices.Value);
			m_half_angle = 0.5 * m_angle;
			m_center_offset_x = 0.5 * ((DoubleComm)this["Edge Length"]).Value;
			// The apothem is half the edge divided by tan of the half angle, and the radius is the
			// hypotenuse of both. For 4 vertices and edge 2, the half angle is π/4, the apothem is
			// 1 and the radius is √2.
			m_center_offset_z = m_center_offset_x / Math.Tan(m_half_angle);
			m_radius = Math.Sqrt(m_center_offset_x * m_center_offset_x + m_center_offset_z * m_center_offset_z);
		}

		protected override void updateVertices(ICommContext context)
		{
			RefreshCache(context);

			double height = Direction.Length;

			// Starting at π/2 plus the half angle makes the first and last vertices sit at π/2 ±
			// half angle, so that edge is horizontal and centered. For the square above, this
			// gives (-1,1), (-1,-1), (1,-1), (1,1).
			double angle = 0.5 * Math.PI + m_half_angle;
			Vertices.ClearAll();
			for (int i = 0; i < NumberOfVertices.Value; ++i)
			{
				PairComm p = new PairComm(m_radius * Math.Cos(angle), m_radius * Math.Sin(angle));
				// Vertex names are 1-based and rebuilt from scratch each time.
				Vertices.Add("Vertex " + (i + 1).ToString(), p);

				angle += m_angle;
			}

			base.updateVertices(context);
		}

		public override void UpdateVertices(ICommContext context)
		{
			base.UpdateVertices(context);
			// The size follows the rebuilt vertices, as in updateEngine.
			updateSize(context);
		}

		protected override void updateAbsoluteVertices(ICommContext context)
		{
			PairComm OffsetVertex = getAbsoluteOffset(context);

			AbsoluteVertices.ClearAll();
			for (int i = 0; i < Vertices.Count; ++i)
				AbsoluteVertices.Add("Vertex " + (i + 1).ToString(), new PairComm(OffsetVertex.X.Value + ((PairComm)Vertices[i]).X.Value, OffsetVertex.Y.Value + ((PairComm)Vertices[i]).Y.Value));
		}

		protected override void updateNormalizedVertices(ICommContext context)
		{
			NormalizedVertices.ClearAll();
			for (int i = 0; i < Vertices.Count; ++i)
				NormalizedVertices.Add("Vertex " + (i + 1).ToString(), new PairComm(-((PairComm)Vertices[i]).Y.Value, ((PairComm)Vertices[i]).X.Value));
		}

		protected override PairComm getAbsoluteOffset(ICommContext context)
		{
			return new PairComm(Transform.Translation.X.Value, Transform.Translation.Z.Value);
		}
		#endregion

		// **********************************************************************
		protected override void repair(Dictionary<string, object> data, ICommContext context)
		{
			base.repair(data, context);
			// Vertices are regenerated after the base repair so they match the repaired edge
			// length and count.
			updateVertices(context);
		}

		// **********************************************************************
		protected override List<string> getClassDefaultPropertyNames()
		{
			// Adds no names of its own to the base defaults.
			return base.getClassDefaultPropertyNames();
		}
	}
}
