/*
 * Models a room for the cooling simulation as a geometry brick whose settings live in a keyed
 * property container. The constructor registers each named value, and the typed properties read it
 * back by the same key, so a key and its getter must stay identical. updateEngine turns size,
 * plenum heights and tile settings into one root scene object: a room box, optional supply and
 * return plenum boxes, a floor grid and ceiling planes. Tile size and offsets also drive the floor
 * axis labels, snapping and position-to-label lookup. The bounds methods give extents by
 * RenderComponents flag, the getMin/Max axis methods scan child geometry, and helpers import
 * legacy values, refresh racks and PDUs after a density change, and derive density from altitude.
 */
#region System Namepaces
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
#endregion
#region Remove for .NET Core
using System.Windows.Forms;
#endregion
#region 3rd Party Namespaces
#endregion
#region Internal Namespaces
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.CoolSim.Interfaces;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Utils;


using Welvoro.CoolSim.Singletons;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
#endregion
namespace Welvoro.CoolSim.Comms
{
	/// <summary>
	/// Axis labels follow the floor tiles: each tile column along X or Z is one label slot, with
	/// spacing equal to FloorTileSize and the first slot centred half a tile past the tile offset.
	/// </summary>
	public class Room : GeometryBrickComm, IAxisLabelsComm, IUsesDataAssessment
	{
		#region Constants
		/// <summary>
		/// Digit table passed to NumericUtilities.ConvertFromBase10 with base 26 when an axis uses
		/// Alphabet or AlphabetReverse labels.
		/// </summary>
		private const string c_base26Chars = @"ABCDEFGHIJKLMNOPQRSTUVWXYZ";
		#endregion
		#region Fields
		/// <summary>
		/// Chooses Integer or Alphabet labels for the X axis and whether the list is reversed; the
		/// constructor switches X to Alphabet while Z stays Integer.
		/// </summary>
		private AxisLabelType m_xAxisLabelType = AxisLabelType.Integer;

		/// <summary>
		/// Added to every label index before it is formatted; with Integer labels a start of 0
		/// makes the first tile "1", a start of 4 makes it "5".
		/// </summary>
		private int m_xAxisLabelStartIndex = 0;

		private AxisLabelType m_zAxisLabelType = AxisLabelType.Integer;

		private int m_zAxisLabelStartIndex = 0;

		/// <summary>
		/// Cached X labels, one per tile column, read by index in GetXAxisLabel; generateXLabels
		/// replaces the list only when the count is under 1000, otherwise the previous list stays.
		/// </summary>
		private List<string> m_xLabels = null;

		private List<string> m_zLabels = null;

		/// <summary>
		/// Backing field for RenderComponents; bounds methods and updateEngine test its bits to
		/// decide which parts count or get drawn.
		/// </summary>
		protected RoomComponent mRenderComponents;
		#endregion
		#region Public Methods

		/// <summary>
		/// A separate instance from the one stored under the "externalFLow" key; ExternalFLow and
		/// updateEngine use the stored one, not this field.
		/// </summary>
		public ExternalFlowUtils globalobject = new ExternalFlowUtils();
		#endregion
		#region IPropertyContainer Implementation
		/// <summary>
		/// Each property getter looks its value up by string key and casts it, so the key must
		/// match the one used in the constructor, including case and spaces.
		/// </summary>
		public DoubleComm Opacity { get { return (DoubleComm)this["opacity"]; } }
		public ExternalFlowUtils ExternalFLow { get { return (ExternalFlowUtils)this["externalFLow"]; } }
		public DoubleComm WallTemperature { get { return (DoubleComm)this["wallTemperature"]; } }
		public DoubleComm WallThermalResistance { get { return (DoubleComm)this["wallThermalResistance"]; } }


		public DoubleComm Velocity { get { return (DoubleComm)this["velocity"]; } }
		public DoubleComm Temperature { get { return (DoubleComm)this["temperature"]; } }
		public DoubleComm Pressure { get { return (DoubleComm)this["pressure"]; } }

		public DoubleComm AirFlowDirection { get { return (DoubleComm)this["airFlowDirection"]; } }

		public DoubleComm ExternalFlowRoomDimX { get { return (DoubleComm)this["externalFlowRoomDimX"]; } }
		public DoubleComm ExternalFlowRoomDimY { get { return (DoubleComm)this["externalFlowRoomDimY"]; } }
		public DoubleComm ExternalFlowRoomDimZ { get { return (DoubleComm)this["externalFlowRoomDimZ"]; } }


		/// <summary>
		/// Overwritten from Size.X, Size.Y and Size.Z at the start of every updateEngine call, so
		/// it holds the room size as of the last engine update.
		/// </summary>
		public TripletComm roomDimension = new TripletComm(0, 0, 0);
		public DoubleComm NonexternalFlowRoomDimX { get { return (DoubleComm)this["nonexternalFlowRoomDimX"]; } }
		public DoubleComm NonexternalFlowRoomDimY { get { return (DoubleComm)this["nonexternalFlowRoomDimY"]; } }
		public DoubleComm NonexternalFlowRoomDimZ { get { return (DoubleComm)this["nonexternalFlowRoomDimZ"]; } }
		public DoubleComm NorthDirectionOffset { get { return (DoubleComm)this["northDirectionOffset"]; } }



		/// <summary>
		/// Keyed by the display string "Set Flow Direction", not a camel-case name like the
		/// properties above.
		/// </summary>
		public BoolComm SetAirFlowDirection { get { return (BoolComm)this["Set Flow Direction"]; } }

		/// <summary>
		/// Bit flags, so parts can be combined; All is the three parts together.
		/// </summary>
		[Flags]
		public enum RoomComponent
		{
			None = 0,
			Room = 1,
			SupplyPlenum = 2,
			ReturnPlenum = 4,
			/// <summary>
			/// 7 is Room | SupplyPlenum | ReturnPlenum (1 + 2 + 4).
			/// </summary>
			All = 7
		}

		private string m_rs_triggerCriteria = "";
		[StateProperty(FieldTypes.Text), Category("Room"),Description("How reference sensor readings combine: Avg, Rms, Max or Min")]
		public string RSTriggerCriteria_string
		{
			get { return m_rs_triggerCriteria; }
			set { m_rs_triggerCriteria = value; }
		}

		string m_refsensortype = "pressure";
		/// <summary>
		/// Plain string with no validation; defaults to "pressure".
		/// </summary>
		public string RefSensorType
		{
			get { return m_refsensortype; }
			set { m_refsensortype = value; }
		}
	


		



		public BoolComm ShowFloorTiles { get { return (BoolComm)this["Show Floor Tiles"]; } }
		/// <summary>
		/// Set to All by the constructor; clearing a bit removes that part from updateEngine's
		/// scene and from GetBounds, but not from GetAllBounds.
		/// </summary>
		public RoomComponent RenderComponents { get { return mRenderComponents; } set { mRenderComponents = value; } }
		/// <summary>
		/// Constructor limits this to 0 to 5 and defaults it to 1.5 ft; a value of 0 means no
		/// supply plenum anywhere in this class.
		/// </summary>
		public DoubleComm SupplyPlenumHeight { get { return (DoubleComm)this["Supply Plenum Height"]; } }
		public BoolComm AllWalls { get { return (BoolComm)this["All Walls"]; } }

		public BoolComm ExternalFlowSimulation { get { return (BoolComm)this["External Flow Simulation"]; } }


		public DoubleComm ReturnPlenumHeight { get { return (DoubleComm)this["Return Plenum Height"]; } }
		public DoubleComm FloorTileSize { get { return (DoubleComm)this["Floor Tile Size"]; } }
		public DoubleComm TileOffsetX { get { return (DoubleComm)this["Tile Offset X"]; } }
		public DoubleComm TileOffsetZ { get { return (DoubleComm)this["Tile Offset Z"]; } }
		public StringComm RoomName { get { return (StringComm)this["Room Name"]; } }
		public DoubleComm FloorArea { get { return (DoubleComm)this["Floor Area"]; } }
		public BoolComm UseAltitude { get { return (BoolComm)this["Use Altitude"]; } }
		public DoubleComm Density { get { return (DoubleComm)this["Density"]; } }
		public DoubleComm Altitude { get { return (DoubleComm)this["Altitude"]; } }
		public BoolComm UsePercentOfTotalFlowrate { get { return (BoolComm)this["Use Percent Of Total Flowrate"]; } }
		public BoolComm UseVolumetricFlowratePerArea { get { return (BoolComm)this["Use Volumetric Flowrate Per Area"]; } }
		public DoubleComm PercentOfTotalFlowrate { get { return (DoubleComm)this["Percent Of Total Flowrate"]; } }
		public DoubleComm VolumetricFlowratePerArea { get { return (DoubleComm)this["Volumetric Flowrate Per Area"]; } }
		[StateProperty(FieldTypes.Text), Category("Room"), Description("Type of label")]
		public AxisLabelType XAxisLabelType { get { return this.m_xAxisLabelType; } set { m_xAxisLabelType = value; } }

		[StateProperty(FieldTypes.Integer), Category("Room"), Description("")]
		public int XAxisLabelStartIndex { get { return this.m_xAxisLabelStartIndex; } set { this.m_xAxisLabelStartIndex = value; } }

		[StateProperty(FieldTypes.Text), Category("Room"), Description("Type of label")]
		public AxisLabelType ZAxisLabelType { get { return this.m_zAxisLabelType; } set { m_zAxisLabelType = value; } }

		[StateProperty(FieldTypes.Integer), Category("Room"), Description("")]
		public int ZAxisLabelStartIndex { get { return this.m_zAxisLabelStartIndex; } set { this.m_zAxisLabelStartIndex = value; } }
		#endregion
		#region IDataAssessmentUser Implementation
		/// <summary>
		/// True for any nonzero supply plenum height, so RefreshFromLegacy setting the height to 0
		/// is what turns the raised floor off.
		/// </summary>
		public bool RaisedFloor { get { return this.SupplyPlenumHeight.Value != 0; } }
		public bool CeilingReturn { get { return this.ReturnPlenumHeight.Value != 0; } }
		#endregion


		/// <summary>
		/// Always returns null and the setter ignores its value, so a room never keeps an
		/// assessment group.
		/// </summary>
		public IDataAssessmentGroup DataAssessmentRoot { get { return null; } set { } }
		#region Construction & Destruction
		/// <summary>
		/// Registers every container value with its default; values added with Add(comm) are keyed
		/// by their Name, values added with Add(key, comm) by the key, and either way the property
		/// getters above depend on those exact strings.
		/// </summary>
		public Room()
		{
			this.m_canBeSelectedInViewer = false;
			this.SmallIconResource = "coolsim_room.png";

			var opacity = new DoubleComm();
			opacity.ValueFromString("1.0");
			this.Add("opacity", opacity);

			var velocity = new DoubleComm();
			velocity.Quantity = "Velocity";
			velocity.ValueFromString("0 m/s");
			this.Add("velocity", velocity);

			var temperature = new DoubleComm();
			temperature.Quantity = "Temperature";
			temperature.ValueFromString("68 F");
			this.Add("temperature", temperature);

			var pressure = new DoubleComm();
			pressure.Quantity = "Pressure";
			pressure.ValueFromString("101325 pa");
			this.Add("pressure", pressure);

			// Stored in the container so ExternalFLow can fetch it and updateEngine can publish it
			// to the context.
			var externalFLow = new ExternalFlowUtils();
			this.Add("externalFLow", externalFLow);

			var wallTemperature = new DoubleComm();
			wallTemperature.Quantity = "Temperature";
			wallTemperature.ValueFromString("72 F");
			this.Add("wallTemperature", wallTemperature);

			var wallThermalResistance = new DoubleComm();
			wallThermalResistance.Quantity = "WallThermalResistance";
			wallThermalResistance.ValueFromString("0.352 m2-K/W");
			this.Add("wallThermalResistance", wallThermalResistance);

			var airFlowDirection = new DoubleComm();
			airFlowDirection.ValueFromString("0");
			this.Add("airFlowDirection", airFlowDirection);

			var externalFlowRoomDimX = new DoubleComm();
			externalFlowRoomDimX.Quantity = "Length";
			externalFlowRoomDimX.ValueFromString("100 ft");
			this.Add("externalFlowRoomDimX", externalFlowRoomDimX);


			var externalFlowRoomDimY = new DoubleComm();
			externalFlowRoomDimY.Quantity = "Length";
			externalFlowRoomDimY.ValueFromString("50 ft");
			this.Add("externalFlowRoomDimY", externalFlowRoomDimY);


			var externalFlowRoomDimZ = new DoubleComm();
			externalFlowRoomDimZ.Quantity = "Length";
			externalFlowRoomDimZ.ValueFromString("100 ft");
			this.Add("externalFlowRoomDimZ", externalFlowRoomDimZ);


			var nonexternalFlowRoomDimX = new DoubleComm();
			nonexternalFlowRoomDimX.Quantity = "Length";
			nonexternalFlowRoomDimX.ValueFromString("30 ft");
			this.Add("nonexternalFlowRoomDimX", nonexternalFlowRoomDimX);


			var nonexternalFlowRoomDimY = new DoubleComm();
			nonexternalFlowRoomDimY.Quantity = "Length";
			nonexternalFlowRoomDimY.ValueFromString("10 ft");
			this.Add("nonexternalFlowRoomDimY", nonexternalFlowRoomDimY);


			var nonexternalFlowRoomDimZ = new DoubleComm();
			nonexternalFlowRoomDimZ.Quantity = "Length";
			nonexternalFlowRoomDimZ.ValueFromString("30 ft");
			this.Add("nonexternalFlowRoomDimZ", nonexternalFlowRoomDimZ);


			var northDirectionOffset = new DoubleComm();
			northDirectionOffset.ValueFromString("0");
			this.Add("northDirectionOffset", northDirectionOffset);

			this.Add("Set Flow Direction", new BoolComm() { Value = false });


			this.Add("Show Floor Tiles", new BoolComm() { Value = true });
			// Tile leakage settings live in their own sub-container named "Tile Leakage", so they
			// are not reachable through this room's own keys or properties.
			var tileLeakageGroup = new SimplePropertyContainerComm() { Name = "Tile Leakage" };
			this.Add("All Walls", new BoolComm() { Value = false});
			tileLeakageGroup.Add(new BoolComm(false) { Name = "Tile Leakage Flag" });
			tileLeakageGroup.Add(new BoolComm(false) { Name = "Percentage Flag" });
			tileLeakageGroup.Add(new BoolComm(false) { Name = "Flowrate Flag" });

			tileLeakageGroup.Add(new DoubleComm(0) { Name = "Tile Leakage Percent" });
			tileLeakageGroup.Add(new DoubleComm(0) { Name = "Tile Leakage Flowrate", Quantity = "FlowRate" });
			
			this.Add(tileLeakageGroup);

			// RangeMin and RangeMax are set before the value is parsed; the default 1.5 ft makes
			// RaisedFloor true for a new room.
			var supplyPlenumHeight = new DoubleComm(0) { Name = "Supply Plenum Height", Quantity = "Length", RangeMin = 0.0, RangeMax = 5.0 };
			supplyPlenumHeight.ValueFromString("1.5 ft");
			this.Add(supplyPlenumHeight);
			// Return plenum starts at 0, so a new room has no ceiling return until a height is
			// entered.
			this.Add(new DoubleComm(0) { Name = "Return Plenum Height", Quantity = "Length", RangeMin = 0.0, RangeMax = 5.0 });
			var floorTileSize = new DoubleComm(0) { Name = "Floor Tile Size", Quantity = "Length" };
			floorTileSize.ValueFromString("2.0 ft");
			this.Add(floorTileSize);
			this.Add(new DoubleComm(0) { Name = "Tile Offset X", Quantity = "Length" });
			this.Add(new DoubleComm(0) { Name = "Tile Offset Z", Quantity = "Length" });
			this.Add(new BoolComm(false) { Name = "Use Altitude" });

			var density = new DoubleComm(0) { Name = "Density", Quantity = "Density" };
			density.ValueFromString("1.225 kg/m3");
			this.Add(density);
			this.Add(new DoubleComm(0) { Name = "Altitude", Quantity = "Length" });

			this.Add(new BoolComm(false) { Name = "Use Percent Of Total Flowrate" });
			this.Add(new BoolComm(false) { Name = "Use Volumetric Flowrate Per Area" });

			this.Add(new DoubleComm(0) { Name = "Percent Of Total Flowrate" });
			this.Add(new DoubleComm(0) { Name = "Volumetric Flowrate Per Area", Quantity = "VolumeFlowRate" });

			this.Add("External Flow Simulation", new BoolComm() { Value = false });

			this.Add("Room Name", new StringComm("Room"));
			var floorArea = new DoubleComm(0) { Quantity = "Area" };
			floorArea.ValueFromString("300 ft2");
			this.Add("Floor Area", floorArea);
			this.Add(new BoolComm(true) { Name = "Same For All Walls" });
			// Each direction gets a temperature and a resistance value named from it, e.g. "Min X"
			// yields "Min X Wall Temperature" and "Min X Wall Resistance", each with the same
			// defaults as the single wall values above.
			List<string> lstDirections = new List<string>();
			lstDirections.Add("All Adjacent");
			lstDirections.Add("Min X");
			lstDirections.Add("Max X");
			lstDirections.Add("Min Z");
			lstDirections.Add("Max Z");
			lstDirections.Add("Ceiling");
			foreach (string dir in lstDirections)
			{
				var dirTemperature = new DoubleComm(0) { Name = dir + " Wall Temperature", Quantity = "Temperature" };
				dirTemperature.ValueFromString("72 F");
				this.Add(dirTemperature);
				var dirResistance = new DoubleComm(0) { Name = dir + " Wall Resistance", Quantity = "WallThermalResistance" };
				dirResistance.ValueFromString("0.352 m2-K/W");
				this.Add(dirResistance);
			}

			// All parts are rendered by default; X gets alphabetic labels and Z integer labels,
			// both starting at index 0.
			mRenderComponents = RoomComponent.All;
			m_xAxisLabelType = AxisLabelType.Alphabet;
			this.XAxisLabelStartIndex = 0;
			this.ZAxisLabelType = AxisLabelType.Integer;
			this.ZAxisLabelStartIndex = 0;
			// Empty lists, so GetXAxisLabel and GetZAxisLabel return empty strings until
			// refreshLabels has filled them.
			m_xLabels = new List<string>(1);
			m_zLabels = new List<string>(1);
			// Default 30 x 10 x 30 ft room; X and Z may not go below 0, while Y's minimum is -1.
			this.Size.X.ValueFromString("30 ft");
			this.Size.X.RangeMin = 0;
			this.Size.X.RangeMax = 500;
			this.Size.Y.ValueFromString("10 ft");
			this.Size.Y.RangeMin = -1;
			this.Size.Y.RangeMax = 500;
			this.Size.Z.ValueFromString("30 ft");
			this.Size.Z.RangeMin = 0;
			this.Size.Z.RangeMax = 500;
		}
		#endregion
		#region IGeometryComm Implementation
		[LaunchableMethod("Geometry")]
		public override void RefreshObject(ICommContext context)
		{


			// Lets the base refresh run first, then finishes the scene unless the object is
			// closing out, when the engine is not touched.
			base.RefreshObject(context);

			if (!IsClosingOut)
			{
				this.GraphicsEngine.FinishScene();
			}
		}
		#endregion


		#region IAxisLabelsComm Implementation
		[LaunchableMethod("IAxisLabels")]
		public double GetXAxisStart()
		{
			// While closing out, every axis getter returns 0 or an empty string so callers see no
			// axis.
			if (this.IsClosingOut) return 0;
			// Label slots are centred on tiles: with offset 1 and tile size 2, the first label
			// sits at 1 + 1 = 2.
			return this.TileOffsetX.Value + (this.FloorTileSize.Value * 0.5);
		}

		[LaunchableMethod("IAxisLabels")]
		public double GetXAxisSpacing()
		{
			if (this.IsClosingOut) return 0;
			return this.FloorTileSize.Value;
		}

		[LaunchableMethod("IAxisLabels")]
		public int GetXAxisCount()
		{
			if (this.IsClosingOut) return 0;
			double spacing = this.GetXAxisSpacing();
			// A zero tile size or zero width means no labels, which also avoids dividing by zero
			// below.
			if ((spacing == 0) || (Size.X.Value == 0)) return 0;

			// Clamps widths above Int32.MaxValue before the conversion to int.
			if (Size.X.Value > Int32.MaxValue) return Int32.MaxValue;

			// Partial tiles count as a slot: width 10.5 with spacing 2 gives ceil(5.25) = 6; width
			// 10 gives exactly 5.
			return Convert.ToInt32(Math.Ceiling(Size.X.Value / spacing));
		}

		[LaunchableMethod("IAxisLabels")]
		public double GetZAxisStart()
		{
			if (this.IsClosingOut) return 0;
			return this.TileOffsetZ.Value + (this.FloorTileSize.Value * 0.5);
		}

		[LaunchableMethod("IAxisLabels")]
		public double GetZAxisSpacing()
		{
			if (this.IsClosingOut) return 0;
			return this.FloorTileSize.Value;
		}

		[LaunchableMethod("IAxisLabels")]
		public int GetZAxisCount()
		{
			if (this.IsClosingOut) return 0;
			double spacing = this.GetZAxisSpacing();
			if ((spacing == 0) || (Size.Z.Value == 0)) return 0;

			if (Size.Z.Value > Int32.MaxValue) return Int32.MaxValue;

			return Convert.ToInt32(Math.Ceiling(Size.Z.Value / spacing));
		}

		[LaunchableMethod("IAxisLabels")]
		public List<string> GetXAxisLabels()
		{
			// Returns the cached list itself, so callers see later regenerations only if they
			// fetch it again.
			return m_xLabels;
		}

		[LaunchableMethod("IAxisLabels")]
		public List<string> GetZAxisLabels()
		{
			return m_zLabels;
		}

		[LaunchableMethod("IAxisLabels")]
		public string GetXAxisLabel(double x_pos)
		{
			if (this.IsClosingOut || (this.FloorTileSize.Value == 0)) return string.Empty;
			// Maps a position to the tile column containing it: x_pos 5, offset 1, tile 2 gives
			// floor(4 / 2) = 2, the third label.
			int i = Convert.ToInt32(Math.Floor((x_pos - TileOffsetX.Value) / FloorTileSize.Value));
			if (i < 0) return string.Empty;
			// Positions before the first tile or past the cached labels (including when the count
			// hit 1000 and no list was built) yield an empty string.
			if (i >= m_xLabels.Count) return string.Empty;
			return m_xLabels[i];
		}

		[LaunchableMethod("IAxisLabels")]
		public string GetZAxisLabel(double z_pos)
		{
			if (this.IsClosingOut || (this.FloorTileSize.Value == 0)) return string.Empty;
			int i = Convert.ToInt32(Math.Floor((z_pos - TileOffsetZ.Value) / FloorTileSize.Value));
			if (i < 0) return string.Empty;
			if (i >= m_zLabels.Count) return string.Empty;
			return m_zLabels[i];
		}
		#endregion

		[LaunchableMethod("Snap")]
		public virtual CBTriple<double> GetUpperLeftTilePos(CBTriple<double> pos, bool byWeight, ICommContext context)
		{
			CBTriple<double> upper_left_pos = new CBTriple<double>();

			// Positions before the tile offset are clamped to the first tile, so they snap as if
			// they sat on the offset.
			double dblOffsetX = Math.Max(0, pos.First - TileOffsetX.Value);
			double dblOffsetZ = Math.Max(0, pos.Third - TileOffsetZ.Value);

			// Indices are one past the tile holding the point, so the corner found is the far edge
			// of that tile.
			CBPair<double, double> tileIndices = new CBPair<double, double>(
				Math.Floor(dblOffsetX / FloorTileSize.Value) + 1,
				Math.Floor(dblOffsetZ / FloorTileSize.Value) + 1);

			// Only X (First) and Z (Third) are set; Y (Second) stays at its default. Example: pos
			// 5, offset 1, tile 2 gives index floor(4 / 2) + 1 = 3 and corner 1 + 3 * 2 = 7.
			upper_left_pos.First = this.TileOffsetX.Value + (tileIndices.First * FloorTileSize.Value);
			upper_left_pos.Third = this.TileOffsetZ.Value + (tileIndices.Second * FloorTileSize.Value);

			// By weight, a point more than half a tile from that corner snaps back one tile: pos 5
			// is 2 from 7, over 1, so it becomes 5; pos 6 is 1 away and stays at 7.
			if (byWeight)
			{
				if (Math.Abs(pos.First - upper_left_pos.First) > this.FloorTileSize.Value * 0.5)
				{
					upper_left_pos.First -= this.FloorTileSize.Value;
				}

				if (Math.Abs(pos.Third - upper_left_pos.Third) > this.FloorTileSize.Value * 0.5)
				{
					upper_left_pos.Third -= this.FloorTileSize.Value;
				}
			}

			return upper_left_pos;
		}

		public override CBTriple<double> GetVisualTranslationOffset(ICommContext context)
		{
			// A room is never offset visually; its geometry is already placed from the origin
			// corner.
			return new CBTriple<double>(0, 0, 0);
		}

		#region UpdateEngine
		[LaunchableMethod("Geometry")]
		public override void UpdateEngine(ICommContext context, bool recurse)
		{
			base.UpdateEngine(context, recurse);
		}
		#endregion
		#region RefreshFromLegacy
		[LaunchableMethod("Geometry")]
		public override void RefreshFromLegacy(ICommContext context)
		{
			// Progress reporting is sized at two steps per geometry child, counted recursively.
			int geometryChildren = this.GetTotalGeometryChildren(true, context);
			this.InitializeReporting(geometryChildren * 2, context);

			// Archival items keep their current name; others take the legacy room name and mirror
			// it into RoomName.
			if (!IsArchivalItem)
			{
				string oldName = ((StringComm)this.Legacy["Room Name"]).Value;

				// An empty legacy name falls back to the next free name built from the common
				// name; a name already used by the parent gets the next free variant of it.
				if (string.IsNullOrEmpty(oldName))
				{
					Name = Parent.GetNextAvailableName(getCommonName());
				}
				else
				{
					Name = (Parent.Contains(oldName)) ? Parent.GetNextAvailableName(oldName) : oldName;
				}

				RoomName.Value = Name;
			}

			// Legacy length maps to X, height to Y and width to Z.
			this.Size.X.Value = ((DoubleComm)this.Legacy["Room Length"]).Value;
			this.Size.Y.Value = ((DoubleComm)this.Legacy["Room Height"]).Value;
			this.Size.Z.Value = ((DoubleComm)this.Legacy["Room Width"]).Value;

			// Plenum heights are copied only when the legacy flag is set; otherwise they become 0,
			// which turns RaisedFloor or CeilingReturn off.
			if (((BoolComm)this.Legacy["Raised Floor Flag"]).Value)
			{
				this.SupplyPlenumHeight.Value = ((DoubleComm)Legacy["Supply Plenum Height"]).Value;
			}
			else
			{
				this.SupplyPlenumHeight.Value = 0;
			}


			if (((BoolComm)this.Legacy["Room Return Plenum Flag"]).Value)
			{
				this.ReturnPlenumHeight.Value = ((DoubleComm)Legacy["Ceiling Return Height"]).Value;
			}
			else
			{
				this.ReturnPlenumHeight.Value = 0;
			}

			this.FloorTileSize.Value = ((DoubleComm)Legacy["Floor Tile Size"]).Value;
			this.TileOffsetX.Value = ((DoubleComm)Legacy["Tile Offset X"]).Value;
			this.TileOffsetZ.Value = ((DoubleComm)Legacy["Tile Offset Z"]).Value;

			// The base import runs after the room's own fields are set, and reporting ends only
			// after both are done.
			base.RefreshFromLegacy(context);
			this.EndReporting(context);
		}
		#endregion

		#region GetBounds
		[LaunchableMethod("Geometry")]
		public override CBTuple<DoubleTriple> GetBounds(ICommContext context)
		{
			// Extends the room volume downward by the supply plenum and upward by the return
			// plenum, each only if its flag is set and its height is positive: Y 10, supply 1.5
			// and return 2 give Y from -1.5 to 12.
			CBTuple<DoubleTriple> vol = GetRoomBounds(context);

			if ((this.RenderComponents & RoomComponent.SupplyPlenum) == RoomComponent.SupplyPlenum)
			{
				if (this.SupplyPlenumHeight.Value > 0)
				{
					vol.First.Y -= this.SupplyPlenumHeight.Value;
				}
			}

			if ((this.RenderComponents & RoomComponent.ReturnPlenum) == RoomComponent.ReturnPlenum)
			{
				if (this.ReturnPlenumHeight.Value > 0)
				{
					vol.Second.Y += this.ReturnPlenumHeight.Value;
				}
			}

			return vol;
		}


		[LaunchableMethod("Geometry")]
		public virtual CBTuple<DoubleTriple> GetAllBounds(ICommContext context)
		{
			CBTuple<DoubleTriple> bounds = GetRoomBounds(context);

			// Unlike GetBounds, ignores RenderComponents and always includes both plenums when
			// their heights are positive.
			if (this.SupplyPlenumHeight.Value > 0)
			{
				bounds.First.Y -= this.SupplyPlenumHeight.Value;
			}

			if (this.ReturnPlenumHeight.Value > 0)
			{
				bounds.Second.Y += this.ReturnPlenumHeight.Value;
			}

			return bounds;
		}


		[LaunchableMethod("Geometry")]
		public virtual CBTuple<DoubleTriple> GetRoomBounds(ICommContext context)
		{
			// X and Z are forced to run from 0 to the room size; Y keeps the base bounds unless
			// the Room flag is set, when it becomes 0 to Size.Y.
			CBTuple<DoubleTriple> vol = base.GetBounds(context);
			vol.First.X = 0;
			vol.Second.X = Size.X.Value;
			vol.First.Z = 0;
			vol.Second.Z = Size.Z.Value;

			if ((this.RenderComponents & RoomComponent.Room) == RoomComponent.Room)
			{
				vol.First.Y = 0;
				vol.Second.Y = Size.Y.Value;
			}
			return vol;
		}

		[LaunchableMethod("Geometry")]
		public virtual CBTuple<DoubleTriple> GetPlenumSupplyBounds(ICommContext context)
		{
			CBTuple<DoubleTriple> vol = GetRoomBounds(context);

			if ((this.RenderComponents & RoomComponent.SupplyPlenum) == RoomComponent.SupplyPlenum)
			{
				if (this.SupplyPlenumHeight.Value > 0)
				{
					// With the flag set and a positive height, the result is the slab below the
					// floor, e.g. height 1.5 gives Y from -1.5 to 0; otherwise the room volume is
					// returned unchanged.
					vol.First.Y = -this.SupplyPlenumHeight.Value;
					vol.Second.Y = 0;
				}
			}

			return vol;
		}

		[LaunchableMethod("Geometry")]
		public virtual CBTuple<DoubleTriple> GetCeilingReturnBounds(ICommContext context)
		{
			CBTuple<DoubleTriple> vol = GetRoomBounds(context);

			if ((this.RenderComponents & RoomComponent.ReturnPlenum) == RoomComponent.ReturnPlenum)
			{
				if (this.ReturnPlenumHeight.Value > 0)
				{
					// The return plenum sits on the ceiling: Size.Y 10 and height 2 give Y from 10
					// to 12.
					vol.First.Y = this.Size.Y.Value;
					vol.Second.Y = this.ReturnPlenumHeight.Value + vol.First.Y;
				}
			}

			return vol;
		}

		[LaunchableMethod("Geometry")]
		public virtual CBTuple<DoubleTriple> GetBoundsByComponent(RoomComponent component, ICommContext context)
		{
			// Checks run in a fixed order, so the first matching bit wins: Room | ReturnPlenum (5)
			// returns GetBounds, and only the full value 7 returns GetAllBounds.
			if ((component & RoomComponent.All) == RoomComponent.All)
			{
				return GetAllBounds(context);
			}
			else if ((component & RoomComponent.Room) == RoomComponent.Room)
			{
				return GetBounds(context);
			}
			else if ((component & RoomComponent.ReturnPlenum) == RoomComponent.ReturnPlenum)
			{
				return GetCeilingReturnBounds(context);
			}
			else if ((component & RoomComponent.SupplyPlenum) == RoomComponent.SupplyPlenum)
			{
				return GetPlenumSupplyBounds(context);
			}
			else
			{
				// None, or any value with none of the three bits, gives a tuple of two freshly
				// constructed triples.
				CBTuple<DoubleTriple> vol = new CBTuple<DoubleTriple>();
				vol.First = new DoubleTriple();
				vol.Second = new DoubleTriple();
				return vol;
			}
		}

		public double getMinXAxis(ICommContext context)
		{

			// Starts at Double.MaxValue so the first child's left edge always replaces it; each
			// child's left edge is its centre minus half its X size.
			double minxAxis = Double.MaxValue;

			List<IGeometryComm> componentsList = GetAllGeometryChildren(context);
			for (int j = 0; j < componentsList.Count; j++)
			{
				IGeometryComm component = componentsList[j];

				minxAxis = Math.Min(component.Transform.Translation.X.Value - component.Size.X.Value * 0.5, minxAxis);

			}
			// Every axis extent below is multiplied by 3.28, which turns metres into feet as the
			// method returns it. The loop covers every child.
			return minxAxis * 3.28;

		}

		public double getMaxXAxis(ICommContext context)
		{

			// Mirrors getMinXAxis, taking each child's centre plus half its X size, with the same
			// conversion factor.
			double maxxAxis = Double.MinValue;
			List<IGeometryComm> componentsList = GetAllGeometryChildren(context);
			for (int j = 0; j < componentsList.Count; j++)
			{
				IGeometryComm component = componentsList[j];
				maxxAxis = Math.Max(component.Transform.Translation.X.Value + component.Size.X.Value * 0.5, maxxAxis);

			}
			return maxxAxis * 3.28;

		}

		public double getMinYAxis(ICommContext context)
		{

			double minyAxis = Double.MinValue;
			string maxMinCommonValue = null;
			List<IGeometryComm> componentsList = GetAllGeometryChildren(context);

			// Counts PDUs by their height, keyed by the height's string form, to find the height
			// shared by the most PDUs.
			Dictionary<string, int> pdu = new Dictionary<string, int>();

			for (int j = 0; j < componentsList.Count; j++)
			{
				IGeometryComm component = componentsList[j];

				if (component is PDU)
				{
					string commonComponent = (component.Size.Y.Value).ToString();
					if (pdu.ContainsKey(commonComponent))
					{
						pdu[commonComponent]++;
					}
					else pdu[commonComponent] = 1;
				}
			}

			double minyCoord = Double.MaxValue;

			// With no PDUs, the lowest positive bottom among VelocityIO children is used instead;
			// bottoms at or below 0 are skipped, and a negative converted result is clamped to 0.
			if (pdu.Count==0)
			{
				

				for (int j = 0; j < componentsList.Count; j++)
				{
					IGeometryComm component = componentsList[j];
					if (component is VelocityIO)
					{

						double tempY = component.Transform.Translation.Y.Value - component.Size.Y.Value * 0.5;
						if(tempY>0) minyCoord = Math.Min(minyCoord, tempY);
					}
				}

				if (minyCoord * 3.28 < 0) return 0;
				return minyCoord * 3.28;
			}

			// Keeps the first key with the highest count in dictionary enumeration order; the
			// tracker starts at Double.MinValue so the first entry always wins.
			foreach (var entry in pdu)
			{
				if (entry.Value > minyAxis)
				{
					maxMinCommonValue = entry.Key;
					minyAxis = entry.Value;
				}
			}

			
			// Uses the bottom of the first PDU found with the most common height, then stops
			// searching.
			for (int j = 0; j < componentsList.Count; j++)
			{
				IGeometryComm component = componentsList[j];


				if (component is PDU)
				{
					if (component.Size.Y.Value.ToString() == maxMinCommonValue)
					{
						minyCoord = component.Transform.Translation.Y.Value - component.Size.Y.Value * 0.5;
						break;
					}
				}
			}


			// Converted bottom minus 0.5, floored at 0: a bottom of 0.5 gives 1.64 - 0.5 = 1.14.
			if (minyCoord * 3.28 - 0.5 < 0) return 0;
			return (minyCoord * 3.28 - 0.5);

		}

		public double getMaxYAxis(ICommContext context)
		{
			double minyAxis = Double.MinValue;

			string maxMinCommonValue = null;
			List<IGeometryComm> componentsList = GetAllGeometryChildren(context);

			Dictionary<string, int> pdu = new Dictionary<string, int>();

			for (int j = 0; j < componentsList.Count; j++)
			{
				IGeometryComm component = componentsList[j];

				if (component is PDU)
				{
					// Keys here are PDU tops (centre plus half height), so the most common top
					// height is chosen.
					string commonComponent = (component.Transform.Translation.Y.Value+ component.Size.Y.Value * 0.5).ToString();
					if (pdu.ContainsKey(commonComponent))
					{
						pdu[commonComponent]++;
					}
					else pdu[commonComponent] = 1;
				}
			}

			double maxyCoord = Double.MinValue;

			// Without PDUs, the largest nonzero VelocityIO bottom (centre minus half height) is
			// used.
			if (pdu.Count == 0)
			{
				

				for (int j = 0; j < componentsList.Count; j++)
				{
					IGeometryComm component = componentsList[j];
					if (component is VelocityIO)
					{
						double tempY = component.Transform.Translation.Y.Value - component.Size.Y.Value * 0.5;
						if(tempY!=0) maxyCoord = Math.Max(maxyCoord, tempY);
					}
				}
			}

			// Same selection as in getMinYAxis: the first key with the highest count wins.
			foreach (var entry in pdu)
			{
				if (entry.Value > minyAxis)
				{
					maxMinCommonValue = entry.Key;
					minyAxis = entry.Value;
				}
			}
			// The chosen key string is parsed back into a number, converted with 3.28 and padded
			// by 0.5: a top of 2 gives 6.56 + 0.5 = 7.06.
			if (pdu.Count == 0)
			{
				return (maxyCoord * 3.28+0.5);
			}
			else return (double.Parse(maxMinCommonValue)* 3.28 + 0.5);

		}


		public double getMinZAxis(ICommContext context)
		{

			double minzAxis = Double.MaxValue;
			List<IGeometryComm> componentsList = GetAllGeometryChildren(context);
			for (int j = 0; j < componentsList.Count; j++)
			{
				
				IGeometryComm component = componentsList[j];

				// Same pattern as the X extents, using each child's Z centre and half its Z size.
				minzAxis = Math.Min(component.Transform.Translation.Z.Value - component.Size.Z.Value * 0.5, minzAxis);
			}
			return minzAxis * 3.28;

		}

		public double getMaxZAxis(ICommContext context)
		{
			double maxzAxis = Double.MinValue;
			List<IGeometryComm> componentsList = GetAllGeometryChildren(context);
			for (int j = 0; j < componentsList.Count; j++)
			{
				IGeometryComm component = componentsList[j];

				// Largest right edge along Z over all children, converted like the others.
				maxzAxis = Math.Max(component.Transform.Translation.Z.Value + component.Size.Z.Value * 0.5, maxzAxis);
			}
			return maxzAxis * 3.28;

		}
		#endregion

		
		#region GraphicsObjectUpdate
		protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
		{
			// Runs before the IsGeometryActive check, so the dimensions, the context item
			// "ExternalFLowUtils" and the external flow refresh happen even when nothing is drawn.
			roomDimension.X.Value = this.Size.X.Value;
			roomDimension.Y.Value = this.Size.Y.Value;
			roomDimension.Z.Value = this.Size.Z.Value;
			context.AddDataItem("ExternalFLowUtils", ExternalFLow);
			ExternalFLow.RefreshObject(context);


			BoxObject go = null;
			// Inactive geometry leaves the scene untouched; labels are not refreshed either.
			if (!IsGeometryActive) return;

			// Labels are rebuilt on each engine update, so tile size or offset changes reach
			// GetXAxisLabel only after this runs.
			RefreshLabels();
			
			var floorColor =  Singletons.CoolSimColors.Instance["Room"];
			var gridColor =  Singletons.CoolSimColors.Instance["Room Gridlines"];

			if ((this.RenderComponents & Room.RoomComponent.Room) == Room.RoomComponent.Room)
			{
				//This code is creating the first Box object
				BoxObject box = new BoxObject();
				box.Selectable = false;
				// The room box is 0.005 larger in X and Z, with reversed normals so its faces
				// render from inside; the floor face is hidden so the grid or floor box shows
				// instead.
				box.Size.Set(this.Size.X.Value + 0.005, Size.Y.Value, Size.Z.Value + 0.005);
				box.ReverseNormals = true;
				box.SortTransparent = false;
				box.Color.Set(floorColor.R.Value, floorColor.G.Value, floorColor.B.Value, floorColor.A.Value);
				box.Translation.Set(Size.X.Value * 0.5, Size.Y.Value * 0.5, Size.Z.Value * 0.5);
				box.HiddenFaces = AlignFaces.Bottom;
				// When a return plenum exists, the ceiling face is hidden too so it does not cover
				// the ceiling planes added later.
				if (this.ReturnPlenumHeight.Value > 0) box.HiddenFaces |= AlignFaces.Top;
				box.Name = this.Name;
				go = box;

				//This code is in creation of floor grid
				GridObject siblingFloorGrid = new GridObject();
				siblingFloorGrid.Name = this.Name + " Floor Grid";
				siblingFloorGrid.Filled = true;
				siblingFloorGrid.LineColor.Set(gridColor.R.Value, gridColor.G.Value, gridColor.B.Value, gridColor.A.Value);
				// The grid fill uses this object's colour with the alpha from CoolSimConstants,
				// not the floor colour used for the box.
				siblingFloorGrid.Color.Set(this.Color.R.Value, this.Color.G.Value, this.Color.B.Value, CoolSimConstants.Instance.FloorGridAlpha.Value);
				siblingFloorGrid.SizeX = Convert.ToSingle(this.Size.X.Value);
				siblingFloorGrid.SizeZ = Convert.ToSingle(this.Size.Z.Value);
				siblingFloorGrid.SpacingX = Convert.ToSingle(FloorTileSize.Value);
				siblingFloorGrid.SpacingZ = Convert.ToSingle(FloorTileSize.Value);
				siblingFloorGrid.OffsetX = Convert.ToSingle(TileOffsetX.Value);
				siblingFloorGrid.OffsetZ = Convert.ToSingle(TileOffsetZ.Value);
				// Child translations are relative to the room box centre, so -Size.Y / 2 puts the
				// grid on the floor, lowered 0.005 to sit just under the box.
				siblingFloorGrid.Translation.Set(0, Size.Y.Value * -0.5 - 0.005, 0);

				// Either the tile grid or a flat green floor box of zero height is attached, never
				// both.
				if (ShowFloorTiles.Value)
				{
					go.AddChild(siblingFloorGrid);
				}
				else
				{
					box = new BoxObject();
					box.Selectable = false;
					box.Size.Set(this.Size.X.Value, 0, this.Size.Z.Value);
					box.ReverseNormals = true;
					box.SortTransparent = true;
					box.Color.Set(0, 0.5, 0, floorColor.A.Value);
					box.Translation.Set(0, Size.Y.Value * -0.5, 0);
					go.AddChild(box);
				}
			}

			// The first part built becomes the root; later parts are attached as its children with
			// positions relative to its centre.
			if ((this.RenderComponents & Room.RoomComponent.SupplyPlenum) == Room.RoomComponent.SupplyPlenum)
			{
				if (this.SupplyPlenumHeight.Value > 0)
				{
					BoxObject plenunSupply = new BoxObject();
					plenunSupply.Selectable = false;
					plenunSupply.Size.Set(Size.X.Value, SupplyPlenumHeight.Value, Size.Z.Value);
					plenunSupply.ReverseNormals = true;
					plenunSupply.SortTransparent = false;
					plenunSupply.Color.Set(floorColor.R.Value, floorColor.G.Value, floorColor.B.Value, floorColor.A.Value);
					plenunSupply.HiddenFaces = AlignFaces.Top;

					if (go == null)
					{
						// As the root, the supply plenum is placed in absolute terms below the
						// floor: height 1.5 puts its centre at Y = -0.75.
						plenunSupply.Translation.Set(Size.X.Value * 0.5, plenunSupply.Size.Y * -0.5, Size.Z.Value * 0.5);
						plenunSupply.Name = this.Name;
						go = plenunSupply;
					}
					else
					{
						// As a child of the room box, the offset is -Size.Y / 2 - height / 2 from
						// the room centre: Y 10 and height 1.5 give -5.75, i.e. absolute -0.75.
						plenunSupply.Translation.Set(0, Size.Y.Value * -0.5 + plenunSupply.Size.Y * -0.5, 0);
						plenunSupply.Name = this.Name + " Supply Plenum";
						go.AddChild(plenunSupply);
					}
				}
			}

			if ((this.RenderComponents & Room.RoomComponent.ReturnPlenum) == Room.RoomComponent.ReturnPlenum)
			{
				if (this.ReturnPlenumHeight.Value > 0)
				{
					//This code is creating the Box object for ReturnPlenumHeight,irrespective who is the parent or child
					BoxObject plenumReturn = new BoxObject();
					plenumReturn.Selectable = false;
					plenumReturn.Size.Set(Size.X.Value, ReturnPlenumHeight.Value, Size.Z.Value);
					plenumReturn.ReverseNormals = true;
					plenumReturn.SortTransparent = false;
					plenumReturn.Color.Set(floorColor.R.Value, floorColor.G.Value, floorColor.B.Value, floorColor.A.Value);
					// Bottom face hidden so the ceiling planes below it stay visible.
					plenumReturn.HiddenFaces = AlignFaces.Bottom;

					//This code is creating a masterplane
					PlaneObject plane = new PlaneObject();

					// As the root, the plenum is centred half its height above the ceiling,
					// lowered 0.005, and the ceiling plane sits at its bottom face.
					if (go == null)
					{
						plenumReturn.Translation.Set(Size.X.Value * 0.5, Size.Y.Value + (plenumReturn.Size.Y * 0.5) - 0.005, Size.Z.Value * 0.5);
						plenumReturn.Name = this.Name;
						go = plenumReturn;
						//This is just creating a plane of 0.2 opacty
						plane.Translation.Set(0, plenumReturn.Size.Y * -0.5, 0);
					}
					else
					{
						//we are creating other object related to room return
						double parentCentreY = go.Translation.Y;
						// The target centre is Size.Y + height / 2 - 0.0025, and subtracting the
						// root centre turns it into a relative offset: with Y 10, height 2 and the
						// room box as root (centre 5), the offset is 5.9975, giving absolute
						// 10.9975.
						plenumReturn.Translation.Set(0, 0.5 * (Size.Y.Value + plenumReturn.Size.Y - 0.005) + Size.Y.Value * 0.5 - parentCentreY, 0);
						plenumReturn.Name = this.Name + " Return Plenum";
						go.AddChild(plenumReturn);

						// Places the ceiling plane at absolute height Size.Y, whichever part is
						// the root.
						plane.Translation.Set(0, Size.Y.Value - parentCentreY, 0);
					}

					plane.Name = this.Name + " Ceiling";
					plane.Filled = true;
					plane.TwoSided = false;
					plane.ReverseNormals = true;
					plane.LineColor.Set(gridColor.R.Value, gridColor.G.Value, gridColor.B.Value, gridColor.A.Value);
					plane.Color.Set(this.Color.R.Value, this.Color.G.Value, this.Color.B.Value, 0.2f);
					plane.SizeX = Convert.ToSingle(this.Size.X.Value);
					plane.SizeZ = Convert.ToSingle(this.Size.Z.Value);
					go.AddChild(plane);

					// A copy of the ceiling plane, unfilled and two-sided, drawn as an outline on
					// top of the translucent fill.
					PlaneObject wireframePlane = new PlaneObject(plane);
					wireframePlane.Filled = false;
					wireframePlane.TwoSided = true;
					go.AddChild(wireframePlane);
				}
			}

			// Nothing is created when no part was built, e.g. with RenderComponents None or only
			// plenums of zero height.
			if (go != null) this.CreateObject(go);
		}
		#endregion
		#region Generate Labels
		/// <summary>
		/// Generates a list of strings for the axis labels.
		/// </summary>
		/// <param name="quantity"></param>
		/// <param name="type"></param>
		/// <returns></returns>
		protected List<string> generateLabels(int start, int quantity, AxisLabelType type)
		{
			// Zero or negative counts, including GetXAxisCount returning 0, give an empty list.
			if (quantity < 1)
			{
				return new List<string>();
			}

			List<string> result = new List<string>(quantity);

			if ((type == AxisLabelType.Integer)
				|| (type == AxisLabelType.IntegerReverse))
			{
				// Integer labels are one-based: start 2 and quantity 3 give "3", "4", "5".
				for (int i = start; i < quantity + start; i++)
				{
					result.Add((i + 1).ToString());
				}
			}
			else
			{
				// Alphabetic labels pass the zero-based index straight to the base-26 conversion
				// with the A-Z digit table.
				for (int i = start; i < quantity + start; i++)
				{
					result.Add(NumericUtilities.ConvertFromBase10(i, 26, c_base26Chars));
				}
			}

			// Reverse types build the list forward first, then flip it: Integer start 0, quantity
			// 3 becomes "3", "2", "1".
			if ((type == AxisLabelType.IntegerReverse)
				|| (type == AxisLabelType.AlphabetReverse))
			{
				result.Reverse();
			}

			return result;
		}

		[LaunchableMethod("Geometry")]
		public virtual void RefreshLabels()
		{
			refreshLabels();
		}

		/// <summary>
		/// Empty override: calling it on a room does nothing, and the base implementation is not
		/// run.
		/// </summary>
		[LaunchableMethod("Geometry")]
		public override void ResetGeometryGUIDs(ICommContext context)
		{

		}

		/// <summary>
		/// Overridable hook behind RefreshLabels; rebuilds X then Z labels from the current tile
		/// settings.
		/// </summary>
		protected virtual void refreshLabels()
		{
			generateXLabels();
			generateZLabels();
		}

		protected void generateXLabels()
		{
			int count = GetXAxisCount();
			// Counts of 1000 or more skip the rebuild and leave the previous list in place, so
			// lookups then use stale or empty labels.
			if (count < 1000)
			{
				this.m_xLabels = this.generateLabels(
					this.XAxisLabelStartIndex,
					count,
					this.m_xAxisLabelType
					);
			}
		}

		protected void generateZLabels()
		{
			int count = GetZAxisCount();
			if (count < 1000)
			{
				m_zLabels = generateLabels(
					ZAxisLabelStartIndex,
					count,
					m_zAxisLabelType
					);
			}
		}
		#endregion

		protected override void resetSelection(IGraphicsEngine engine, ICommContext context)
		{
			// Resetting selection on a room clears every selection in the engine, not just this
			// object's.
			this.GraphicsEngine.DeselectAll();
		}

		#region Trending

		public override IStateApplierContainer GetBrowsableTree(ICommContext context)
		{
			return base.GetBrowsableTree(context);
		}

		protected override void buildBrowsableChildren(IStateApplierContainer parent, ICommContext context)
		{
			this.GetBrowsableChildren(context);
		}
		#endregion

		public void RebuildAssessmentData(ICommContext context)
		{

		}


		public void RefreshComponentDueToChangeInDesity(ICommContext context)
		{
			// Uses the first RackRowContainer found under the root document; a null search result
			// throws.
			ICommBase lRackRowContainer = ((CoolSimDoc)context.CurrentRootDocument).GetCommChildrenByType("RackRowContainer", true)?[0];

			if (lRackRowContainer == null)
			{
				throw new Exception("No RackRow Container Found!!");
			}

			// Every rack row recalculates its values against this room, which supplies the
			// density.
			foreach (RackRow lRackRow in (RackRowContainer)lRackRowContainer)
			{                
				lRackRow.RefreshRackValue(this);
			}

			//PDU Case
			List<ICommBase> lPDUContainer = ((CoolSimDoc)context.CurrentRootDocument).GetCommChildrenByType("PDU", true);

			// A null search result throws; an empty list passes and simply refreshes nothing.
			if (lPDUContainer == null)
			{
				throw new Exception("No PDU Container Found!!");
			}

			List<PDU> lPduList = new List<PDU>();
			// Only children whose Type is exactly "PDU" are collected, then each refreshes its
			// values against this room.
			foreach (PDU val in lPDUContainer.Where(lPdu => lPdu.Type == "PDU"))
			{
				lPduList.Add(val);
			}

			foreach (PDU pdu in lPduList)
			{
				pdu.RefreshPDUValues(this);
			}
		}

		public void SetDesityAccordittoAltitude(ICommContext context)
		{
			// Altitude is scaled by 0.001 before the power law; at altitude 0 the result is (44.33
			// / 42.2665) ^ 4.255, about 1.225, matching the constructor's default density.
			Density.Value = Math.Pow(((44.33 - (Altitude.Value * (0.001))) / (42.2665)), (4.255));

		}

		public void callExternalFlowUpdateFunction(ICommContext context)
		{
			// Same density formula as SetDesityAccordittoAltitude, computed from the current
			// Altitude.
			Density.Value = Math.Pow(((44.33 - Altitude.Value * 0.001) / 42.2665), (4.255));
		}

		public double getflowdirectionwrtNAxis(double NorthOffset, double flowdirectionwrtX)
		{

			// Converts a direction measured from the X axis into one measured from north: offset 0
			// and flow 10 give 100; offset 120 and flow 10 give -20, which wraps to 340.
			double finaldirectionwrtN = 90 - NorthOffset + flowdirectionwrtX;
			// Only negative results are wrapped; results above 360 are returned unchanged, e.g.
			// offset 0 and flow 300 give 390.
			if (finaldirectionwrtN < 0)
			{
				return 360 + finaldirectionwrtN;
			}
			else return finaldirectionwrtN;
		}

	}


}
