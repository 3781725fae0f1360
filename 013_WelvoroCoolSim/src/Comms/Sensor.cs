/*
 * Models a sensor as a box in a room's geometry. updateEngine draws the box at its transform plus
 * the display offset, optionally framed by a highlight. repair finds the enclosing room, snaps the
 * sensor and clips it to the room's bounds before the base repair. UpdateSensorPosition treats its
 * argument as a corner and stores the matching centre.
 */
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics.Interfaces;
using System;
using System.Collections.Generic;
using Welvoro.Graphics.Interfaces;
using Welvoro.CoolSim.Singletons;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Context;
using Welvoro.Graphics.Base;
using Welvoro.Comm;

namespace Welvoro.CoolSim.Comms
{
	public class Sensor : GeometryBrickComm
	{
		/// <summary>
		/// Starts true, while every other flag in the class starts false.
		/// </summary>
		private bool rs_sensor_available = true;

		public enum SensorType
		{
			TemperatureType,
			PressureType,
		}

		public bool HighlightSensor{ get { return m_highlightSensor; }
			set{ m_highlightSensor = value; }}



		public bool RSSensor{ get { return rs_sensor; }
			set{ rs_sensor = value; }}

		public bool RSSensor_available
		{ get { return rs_sensor_available; }
			set { rs_sensor_available = value; }}

		public bool SensorInitialised
		{ get { return m_sensorInitialised; }
			set { m_sensorInitialised = value; }}

		public bool SensorInitFileOpen
		{ get { return m_sensorInitFileOpen; }
			set { m_sensorInitFileOpen = value; }}

		private bool m_highlightSensor;
		private bool m_sensorInitialised;
		private bool m_sensorInitFileOpen;
		/// <summary>
		/// Once SensorInitialised is set, this value is drawn as the Y position in place of the
		/// transform's Y.
		/// </summary>
		public double initY;
		private Room m_room;
		private bool rs_sensor;

		public Sensor()
		{
			ContainerNotStoredInDB = false;
			UseDirectEditDialog = true;
			InitializeYPosition();
		}

		protected override void updateEngine(
				IGraphicsEngine engine, ICommContext context)
		{
			// Nothing is drawn while geometry is inactive or the sensor is being edited.
			if (IsGeometryActive && !IsEditing)
			{
				CBTriple<double> originOffset = getDisplayOffset(context);

				BoxObject sensor = new BoxObject();
				sensor.Name = Name;
				sensor.TextFaces = AlignFaces.Top | AlignFaces.Front;
				sensor.Color = new Color(Color.R.Value, Color.G.Value, Color.B.Value, Color.A.Value);
				sensor.Size.Set(Size.X.Value, Size.Y.Value, Size.Z.Value);
				// Only the vertical coordinate switches; X and Z always come from the transform.
				if (m_sensorInitialised)
				{
					sensor.Translation.Set(Transform.Translation.X.Value + originOffset.First, initY + originOffset.Second, Transform.Translation.Z.Value + originOffset.Third);
				}
				else
				{
					sensor.Translation.Set(Transform.Translation.X.Value + originOffset.First, Transform.Translation.Y.Value + originOffset.Second, Transform.Translation.Z.Value + originOffset.Third);
				}


				// The frame is a child with zero translation, so it sits on the sensor. It is
				// drawn in orange (1, 0.4, 0) with a 0.025 margin.
				if (HighlightSensor)
				{
					FrameObject highlight = new FrameObject();
					highlight.Size.Set(Size.X.Value, Size.Y.Value, Size.Z.Value);
					highlight.Translation.Set(0, 0, 0);
					highlight.Margin = (double)(0.025);
					highlight.Color.Set((1), 0.4, (0));
					highlight.TextFaces = AlignFaces.Top;
					sensor.AddChild(highlight);
				}


				CreateObject(sensor);
			}
		}

		protected override void repair(Dictionary<string, object> data, ICommContext context)
		{
			if (!IsGeometryActive)
				return;

			// The room comes from the nearest CoolSimDoc ancestor first, and otherwise from the
			// GeometryParent id. If neither finds a Room, no snap or clip happens, but the base
			// repair still runs.
			IContainerComm roomContainer = GetNextCommParentByType("CoolSimDoc");
			Room room = null;
			if (roomContainer is CoolSimDoc)
			{
				room = ((CoolSimDoc)roomContainer).GetRoom();
			}
			else if (!string.IsNullOrEmpty(GeometryParent))
			{
				var parent = SearchManager.Instance.GetGuidById<IGeometryComm>(GeometryParent, context);
				if (parent != null && parent is Room)
				{
					room = ((Room)parent);
				}
			}

			if (room != null)
			{
				// The bounds are read, then the sensor is snapped, and then clipped, so a snap
				// cannot leave it outside the room.
				CBTuple<DoubleTriple> roomBase = room.GetAllBounds(context);

				PerformSnap(context);

				//clip to bounding box of the room
				clipObject(roomBase, ClipType.ClipAnySide, context);
			}

			base.repair(data, context);
		}

		protected override string getBaseName()
		{
			return "Sensor";
		}

		public void UpdateSensorPosition(TripletComm position, ICommContext context)
		{
			try
			{
				// Each axis adds half the size to the corner, for example corner X 2.0 with width
				// 0.4 gives a centre at 2.2.
				Transform.Translation.X.Value = position.X.Value + Size.X.Value * 0.5;
				Transform.Translation.Y.Value = position.Y.Value + Size.Y.Value * 0.5;
				Transform.Translation.Z.Value = position.Z.Value + Size.Z.Value * 0.5;
				RefreshObject(context);
			}
			catch (Exception e)
			{
				// Any failure is rethrown as a plain Exception carrying only the original message
				// after the "Invalid Input Data." line.
				throw new Exception("Invalid Input Data.\n" + e.Message);
			}
		}

		public void InitializeYPosition()
		{
		}

		
	}
}
