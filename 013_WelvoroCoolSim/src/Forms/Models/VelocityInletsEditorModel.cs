/*
 * Backs a dialog that edits one velocity inlet or outlet object. Load fetches the selected
 * VelocityIO from the context, and populateData converts its stored SI values into the user's
 * preferred units and sends them to the view in a single "UpdateAndShowDialog" event. After that
 * the view drives everything through HandleCommandEvent, which routes each named command to a
 * private handler. Handlers that change the object convert incoming values back to metres, m³/s,
 * kelvin or pascals, write them into m_io and call RefreshObject. Handlers that only change a
 * display unit convert the stored value and fire a model property event carrying it. Geometry is
 * held as a centre translation plus a size, with the start corner derived as centre minus half
 * size, and velocity is computed as flow rate divided by the cached in-plane area m_area.
 */
namespace Welvoro.CoolSim.Forms.Models
{
  using System;
  using System.Collections.Generic;
  using Welvoro.Comm;
  using Welvoro.Comm.AtomLists;
  using Welvoro.Comm.Base;
  using Welvoro.Comm.Commands;
  using Welvoro.Comm.Context;
  using Welvoro.Comm.Containers;
  using Welvoro.CoolSim.Comms;
  using Welvoro.CoolSim.Forms.Controllers;
  /// <summary>
  /// The VelocityInletsEditorModel class.
  /// </summary>
  /// <seealso cref="Welvoro.CoolSim.Forms.Models.ModelBase" />
  public class VelocityInletsEditorModel : ModelBase
  {
    private enum Plane { XY, YZ, XZ }

    /// <summary>
    /// Each unit enum is translated to and from the exact strings of the preference system by the
    /// getXxxUnitString and getXxxUnitEnum pairs further down. An unrecognised string falls back to
    /// the SI member: PA, M, M3_S, M_S or K.
    /// </summary>
    private enum PressureUnit { PA, MMHG, INH2O, LBF_IN2, LBF_FT2 }

    private enum LengthUnit { M, CM, MM, FT, IN, U }

    private enum FlowRateUnit { CFM, M3_S, }

    private enum VelocityUnit { FT_MIN, M_S, FT_S }

    private enum TemperatureUnit
    {
      K, R, F, C,
    }

    /// <summary>
    /// Preferred length unit, reset to M and then resolved from the preference string on each
    /// populateData call. Its string is sent to the view as "Unit".
    /// </summary>
    private LengthUnit m_lengthUnit;
    private LengthUnit m_lastLengthUnit;

    /// <summary>
    /// Preferred temperature unit, resolved in populateData. It is K when the preference string is
    /// not one of the four known letters.
    /// </summary>
    private TemperatureUnit m_tunit;
    private TemperatureUnit m_lastTUnit;

    /// <summary>
    /// Preferred pressure unit from populateData. It is PA when the preference string does not
    /// match one of the five known spellings.
    /// </summary>
    private PressureUnit m_punit;

    private PressureUnit m_lastPUnit;

    /// <summary>
    /// The flow-rate and velocity preferences start at their SI members here and are overwritten by
    /// populateData from the application's preferred units.
    /// </summary>
    private FlowRateUnit m_funit = FlowRateUnit.M3_S;
    private FlowRateUnit m_lastFUnit = FlowRateUnit.M3_S;

    private VelocityUnit m_vunit = VelocityUnit.M_S;
    private VelocityUnit m_lastVUnit = VelocityUnit.M_S;

    private FlowRateUnit m_airFlowRate;

    private TemperatureUnit m_airTemp;

    private PressureUnit m_pressure;

    private VelocityUnit m_velocity;

    /// <summary>
    /// The object being edited, assigned only in Load from the context's "SelectedVelocityIO" item.
    /// Handlers read and write its Size, Transform.Translation, flow, pressure and temperature
    /// values directly, all in SI units.
    /// </summary>
    private VelocityIO m_io;
    /// <summary>
    /// Start corner and size converted to the preferred length unit for display. They are rebuilt
    /// on each populateData call and sent to the view as "StartPosition" and "Dimension".
    /// </summary>
    private TripletComm m_startPosition;
    private TripletComm m_startPositionInRoom;
    private TripletComm m_dimension;
    /// <summary>
    /// Holder that receives m_io.UnitVector.Values in populateData and is sent to the view as
    /// "UnitVectorData".
    /// </summary>
    private NormalVectorComm m_unitVector;
    /// <summary>
    /// Plane last applied by this model, set from m_io.Plane in populateData and after each change
    /// in updatePlane. updatePlane uses it to decide which size component to move and to ignore a
    /// repeat of the current plane.
    /// </summary>
    private VelocityIOPlane mprev_plane;

    /// <summary>
    /// Flags copied from m_io in populateData and sent as "IOStatus", "OnRoomStatus" and
    /// "NormalToSurfaceStatus".
    /// </summary>
    private bool m_isInlet;
    private bool m_isOnRoom;
    private bool m_isNormalToSurface;

    /// <summary>
    /// Display-unit values for the dialog fields, converted from the SI values on m_io in
    /// populateData.
    /// </summary>
    private double m_pressureVal;
    private double m_airFlowRateVal;
    private double m_airFlowRateOrigVal;
    private double m_airTempVal;
    private double m_velocityVal;

    /// <summary>
    /// Start corner in metres, computed in populateData as centre minus half size on each axis.
    /// </summary>
    private double m_startX;
    private double m_startY;
    private double m_startZ;
    /// <summary>
    /// Room captured once in the constructor. Its Size, in metres, gives the far-side offsets for
    /// on-room placement and the values returned by the on-wall unit handlers.
    /// </summary>
    Welvoro.CoolSim.Comms.Room m_room;
    private double m_startXUnit;
    private double m_startYUnit;
    private double m_startZUnit;
    private double m_dimUnitX;
    private double m_dimUnitY;
    private double m_dimUnitZ;
    private double m_startXInRoom;
    private double m_startYInRoom;
    private double m_startZInRoom;
    private double m_unitXVec;
    private double m_unitYVec;
    private double m_unitZVec;
    /// <summary>
    /// Size in metres, copied from m_io in populateData before it is converted for display.
    /// </summary>
    private double m_dimX;
    private double m_dimY;
    private double m_dimZ;
    /// <summary>
    /// In-plane area in square metres, set only by calculateArea. Every velocity computation
    /// divides the flow rate by it, so velocity reflects the size as of the last calculateArea
    /// call. A zero area gives an infinite or NaN velocity rather than an exception, because the
    /// division is done in double.
    /// </summary>
    private double m_area;
    /// <summary>
    /// Initializes a new instance of the <see cref="VelocityInletsEditorModel" /> class.
    /// </summary>
    /// <param name="context">The context.</param>
    public VelocityInletsEditorModel(ICommContext context)
      : base(context)
    {
      // The room is read once here, whereas getRange fetches it again on each call. The cast
      // throws InvalidCastException if the root document is not a CoolSimDoc.
      m_room = ((CoolSimDoc)context.CurrentRootDocument).GetRoom();
    }

    /// <summary>
    /// Handles the command event.
    /// </summary>
    /// <param name="sender">The sender of the command.</param>
    /// <param name="args">The  <see cref="Welvoro.Comm.Commands.CommandEventArgs" /> instance containing the event data.</param>
    public override void HandleCommandEvent(IView sender, Welvoro.Comm.Commands.CommandEventArgs args)
    {
      // Any exception from a handler is caught and discarded here, whether from a missing key, a
      // failed cast or m_io not yet loaded. The view then gets no event for that command, and any
      // fields the handler wrote before the throw stay written.
      try
      {
        // Command names are matched exactly and case-sensitively, and unknown names fall to
        // default and do nothing. Each handler receives the raw args.Data dictionary and looks up
        // its own keys.
        switch (args.CommandName)
        {
          case "UpdatedimensionXUnit":
            this.updatedimensionXUnit(args.Data);
            break;
          case "UpdatedimensionYUnit":
            this.updatedimensionYUnit(args.Data);
            break;
          case "UpdatedimensionZUnit":
            this.updatedimensionZUnit(args.Data);
            break;
          case "UpdateInRoomStartXUnit":
            this.updateInRoomStartXUnit(args.Data);
            break;
          case "UpdateInRoomStartYUnit":
            this.updateInRoomStartYUnit(args.Data);
            break;
          case "UpdateInRoomStartZUnit":
            this.updateInRoomStartZUnit(args.Data);
            break;
          case "UpdateAirFlowRateUnit":
            this.updateAirFlowRateUnit(args.Data);
            break;
          case "UpdateVelocityUnit":
            this.updateVelocityUnit(args.Data);
            break;
          case "FlipFlowDirection":
            this.flipFlowDirection(args.Data);
            break;
          case "UpdateTemperatureUnit":
            this.updateTemperatureUnit(args.Data);
            break;
          case "UpdatePressureUnit":
            this.updatePressureUnit(args.Data);
            break;
          case "UpdateInRoomStartXValue":
            this.updateInRoomStartXValue(args.Data);
            break;
          case "UpdateInRoomStartYValue":
            this.updateInRoomStartYValue(args.Data);
            break;
          case "UpdateInRoomStartZValue":
            this.updateInRoomStartZValue(args.Data);
            break;
          case "UpdateDimensionXValue":
            this.updateDimensionXValue(args.Data);
            break;
          case "UpdateDimensionYValue":
            this.updateDimensionYValue(args.Data);
            break;
          case "UpdateDimensionZValue":
            this.updateDimensionZValue(args.Data);
            break;
          case "UpdatePlane":
            this.updatePlane(args.Data);
            break;
          case "UpdateAirFlowRate":
            this.updateAirFlowRate(args.Data);
            break;
          case "UpdatePressureValue":
            this.updatePressureValue(args.Data);
            break;
          case "UpdateTempValue":
            this.updateTempValue(args.Data);
            break;
          case "AlignArrowTowardZ":
            this.AlignArrowTowardZ(args.Data);
            break;
          case "UpdateArrows":
            this.UpdateArrows(args.Data);
            break;
          case "UpdateOnRoomWallStartIndex":
            this.updateOnRoomWallStartIndex(args.Data);
            break;
          case "UpdateIsOnRoomChecked":
            this.updateIsOnRoomChecked(args.Data);
            break;
          case "UpdateOnRoomWallStartZUnit":
            this.updateOnRoomWallStartZUnit(args.Data);
            break;
          case "UpdateOnRoomWallStartYUnit":
            this.updateOnRoomWallStartYUnit(args.Data);
            break;
          case "UpdateInletToOutlet":
            this.updateInletToOutlet(args.Data);
            break;
          case "UpdateOutletToInlet":
            this.updateOutletToInlet(args.Data);
            break;
          case "UpdateOnRoomWallStartXUnit":
            this.updateOnRoomWallStartXUnit(args.Data);
            break;
          case "UpdatePositions":
            this.updatePositions(args.Data);
            break;
          case "UpdatePositionsWRTInletOrOutlet":
            this.updatePositionsWRTInletOrOutlet(args.Data);
            break;
          case "UpdateName":
            this.updateName(args.Data);
            break;
          default:
            break;
        }
      }
      catch (Exception)
      {
      }
    }

    /// <summary>
    /// Snaps an on-room object to one of two placements chosen by OnRoomWallStartIndex. Index 1
    /// puts the start corner on the room's far boundary along the plane's normal axis, and index 0
    /// puts it at the origin; the in-plane axes start at 0 in both. When IsOnRoom is false or the
    /// index is any other value, the translation is left as is and only the refresh and the event
    /// happen.
    /// </summary>
    private void updatePositions(Dictionary<string, object> data)
    {
      // The centre is half size plus start on each axis. Example: XY plane, size (2, 1, 0) and a 3
      // m room height give centre (1, 0.5, 3), so the zero-thickness face lies at z = 3.
      if (m_io.IsOnRoom && m_io.OnRoomWallStartIndex.Value == 1)
      {
        if (m_io.Plane == VelocityIOPlane.XY)
        {
          m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + 0;
          m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + 0;
          m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + m_room.Size.Z.Value;
        }

        if (m_io.Plane == VelocityIOPlane.YZ)
        {
          m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + m_room.Size.X.Value;
          m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + 0;
          m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + 0;
        }

        if (m_io.Plane == VelocityIOPlane.XZ)
        {
          m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + 0;
          m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + m_room.Size.Y.Value;
          m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + 0;
        }
      }

      // Index 0 puts the start corner at the origin for every plane, so the three branches below
      // compute the same centre.
      if (m_io.IsOnRoom && m_io.OnRoomWallStartIndex.Value == 0)
      {
        if (m_io.Plane == VelocityIOPlane.XY)
        {
          m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + 0;
          m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + 0;
          m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + 0;
        }

        if (m_io.Plane == VelocityIOPlane.YZ)
        {
          m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + 0;
          m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + 0;
          m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + 0;
        }

        if (m_io.Plane == VelocityIOPlane.XZ)
        {
          m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + 0;
          m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + 0;
          m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + 0;
        }
      }

      m_io.RefreshObject(Context);

      // The incoming dictionary is replaced with a fresh one that reports only the wall index.
      data = new Dictionary<string, object>();

      data.Add("OnWallStartIndex", m_io.OnRoomWallStartIndex.Value);

      var eventArgs = CreateCommandEventArgs("UpdateOnRoomWallPosition", data);

      FireModelPropertyChanged(this, eventArgs);
    }

    /// <summary>
    /// Converts the room's Z size from metres into the unit the view asked for and returns it with
    /// the current wall index; m_io is not changed. With index 1 this is the Z start that
    /// updatePositions uses for the XY plane.
    /// </summary>
    private void updateOnRoomWallStartZUnit(Dictionary<string, object> data)
    {
      var updatedWithUnits = data["OnWallStartZUnit"].ToString();

      var startZUnit = GetDisplayStringForUnits(m_room.Size.Z.Value, "Length", getLengthUnitString(LengthUnit.M), updatedWithUnits);

      data = new Dictionary<string, object>();

      data.Add("OnWallStartZValue", startZUnit);
      data.Add("OnWallStartIndex", this.m_io.OnRoomWallStartIndex.Value);

      var eventArgs = CreateCommandEventArgs("UpdateOnRoomWallStartZ", data);

      FireModelPropertyChanged(this, eventArgs);
    }

    /// <summary>
    /// Stores the flag as given and refreshes the object. The cast throws if "ReverseFlowDirection"
    /// is missing or is not a bool, and the dispatcher swallows that exception.
    /// </summary>
    private void flipFlowDirection(Dictionary<string, object> data)
    {
      m_io.FlipFlowDirection.Value = (bool)data["ReverseFlowDirection"];
      m_io.RefreshObject(Context);
    }

    /// <summary>
    /// Same as the Z variant, but for the room's Y size, which is the Y start on the XZ plane when
    /// the wall index is 1.
    /// </summary>
    private void updateOnRoomWallStartYUnit(Dictionary<string, object> data)
    {
      var updatedWithUnits = data["OnWallStartYUnit"].ToString();

      var startYUnit = GetDisplayStringForUnits(m_room.Size.Y.Value, "Length", getLengthUnitString(LengthUnit.M), updatedWithUnits);

      data = new Dictionary<string, object>();

      data.Add("OnWallStartYValue", startYUnit);
      data.Add("OnWallStartIndex", this.m_io.OnRoomWallStartIndex.Value);

      var eventArgs = CreateCommandEventArgs("UpdateOnRoomWallStartY", data);

      FireModelPropertyChanged(this, eventArgs);
    }

    /// <summary>
    /// Same again for the room's X size, which is the X start on the YZ plane when the wall index
    /// is 1.
    /// </summary>
    private void updateOnRoomWallStartXUnit(Dictionary<string, object> data)
    {
      var updatedWithUnits = data["OnWallStartXUnit"].ToString();

      var startXUnit = GetDisplayStringForUnits(m_room.Size.X.Value, "Length", getLengthUnitString(LengthUnit.M), updatedWithUnits);

      data = new Dictionary<string, object>();

      data.Add("OnWallStartXValue", startXUnit);
      data.Add("OnWallStartIndex", this.m_io.OnRoomWallStartIndex.Value);

      var eventArgs = CreateCommandEventArgs("UpdateOnRoomWallStartX", data);

      FireModelPropertyChanged(this, eventArgs);
    }

    /// <summary>
    /// Only the flag changes here: there is no repositioning and no refresh. The new state takes
    /// effect at the next call that checks IsOnRoom, such as updatePositions or
    /// updatePositionsWRTDimension.
    /// </summary>
    private void updateIsOnRoomChecked(Dictionary<string, object> data)
    {
      bool IsOnRoomChecked = (bool)data["IsOnRoomChecked"];

      this.m_io.IsOnRoom = IsOnRoomChecked;
    }

    /// <summary>
    /// Both direction handlers ignore their data, set IsInlet and refresh the object.
    /// </summary>
    private void updateInletToOutlet(Dictionary<string, object> data)
    {
      m_io.IsInlet = false;
      m_io.RefreshObject(Context);
    }

    private void updateOutletToInlet(Dictionary<string, object> data)
    {
      m_io.IsInlet = true;
      m_io.RefreshObject(Context);
    }

    /// <summary>
    /// Stores the new index and repositions by the same rules as updatePositions, but fires no
    /// event back to the view. An index other than 0 or 1, or IsOnRoom being false, leaves the
    /// translation unchanged.
    /// </summary>
    private void updateOnRoomWallStartIndex(Dictionary<string, object> data)
    {
      // The unboxing needs a boxed int. A long or a string here throws, and the whole command is
      // dropped.
      var updatedOnRoomWallStartIndex = (int)data["OnWallStartIndexChanged"];

      m_io.OnRoomWallStartIndex.Value = updatedOnRoomWallStartIndex;

      if (m_io.IsOnRoom && m_io.OnRoomWallStartIndex.Value == 1)
      {
        if (m_io.Plane == VelocityIOPlane.XY)
        {
          m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + 0;
          m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + 0;
          m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + m_room.Size.Z.Value;
        }

        if (m_io.Plane == VelocityIOPlane.YZ)
        {
          m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + m_room.Size.X.Value;
          m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + 0;
          m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + 0;
        }

        if (m_io.Plane == VelocityIOPlane.XZ)
        {
          m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + 0;
          m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + m_room.Size.Y.Value;
          m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + 0;
        }
      }

      if (m_io.IsOnRoom && m_io.OnRoomWallStartIndex.Value == 0)
      {
        if (m_io.Plane == VelocityIOPlane.XY)
        {
          m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + 0;
          m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + 0;
          m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + 0;
        }

        if (m_io.Plane == VelocityIOPlane.YZ)
        {
          m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + 0;
          m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + 0;
          m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + 0;
        }

        if (m_io.Plane == VelocityIOPlane.XZ)
        {
          m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + 0;
          m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + 0;
          m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + 0;
        }
      }

      m_io.RefreshObject(Context);
    }

    /// <summary>
    /// The incoming temperature is converted from the view's unit to kelvin before it is stored,
    /// because m_io keeps temperature in K. Nothing is sent back to the view.
    /// </summary>
    private void updateTempValue(Dictionary<string, object> data)
    {
      var tempValue = (double)data["TempValue"];

      var tempUnit = data["TempUnit"].ToString();

      tempValue = GetDisplayStringForUnits(tempValue, "Temperature", tempUnit, getTemperatureUnitString(TemperatureUnit.K));

      m_io.AirTemperature.Value = tempValue;
    }

    /// <summary>
    /// When "SpecifiyAngle" is true, the direction is forced to (0, 0, -1) and marked as not normal
    /// to the surface, whatever the plane. Otherwise the direction becomes the negative normal of
    /// the plane (XY gives -Z, YZ gives -X, XZ gives -Y) and IsNormalToSurface is set. A plane
    /// outside those three leaves the vector unchanged but still refreshes.
    /// </summary>
    private void AlignArrowTowardZ(Dictionary<string, object> data)
    {
      if ((bool)data["SpecifiyAngle"] == true)
      {
        m_io.IsNormalToSurface = false;
        m_io.UnitVector.X.Value = 0;
        m_io.UnitVector.Y.Value = 0;
        m_io.UnitVector.Z.Value = -1;
      }
      else if (m_io.Plane == VelocityIOPlane.XY)
      {
        m_io.IsNormalToSurface = true;
        m_io.UnitVector.X.Value = 0;
        m_io.UnitVector.Y.Value = 0;
        m_io.UnitVector.Z.Value = -1;
      }
      else if (m_io.Plane == VelocityIOPlane.YZ)
      {
        m_io.IsNormalToSurface = true;
        m_io.UnitVector.X.Value = -1;
        m_io.UnitVector.Y.Value = 0;
        m_io.UnitVector.Z.Value = 0;
      }
      else if (m_io.Plane == VelocityIOPlane.XZ)
      {
        m_io.IsNormalToSurface = true;
        m_io.UnitVector.X.Value = 0;
        m_io.UnitVector.Y.Value = -1;
        m_io.UnitVector.Z.Value = 0;
      }

      m_io.RefreshObject(Context);
    }

    /// <summary>
    /// Takes an explicit direction from the view and clears IsNormalToSurface. The components are
    /// copied one by one into the existing vector and stored as received, without normalising. If
    /// "UnitVectors" is not a TripletComm, the as-cast gives null and the next line throws.
    /// </summary>
    private void UpdateArrows(Dictionary<string, object> data)
    {
      m_io.IsNormalToSurface = false;

      var unitVector = data["UnitVectors"] as TripletComm;
      m_io.UnitVector.X.Value = unitVector.X.Value;
      m_io.UnitVector.Y.Value = unitVector.Y.Value;
      m_io.UnitVector.Z.Value = unitVector.Z.Value;

      m_io.RefreshObject(Context);
    }

    /// <summary>
    /// Calculates the area of velocity IO.
    /// </summary>
    private void calculateArea()
    {
      // Multiplies the two sizes that lie in the plane. Example: YZ with Y = 2 m and Z = 1.5 m
      // gives 3 m². Any plane value other than YZ or XZ, including XY, takes the X by Y branch.
      if (m_io.Plane == VelocityIOPlane.YZ)
      {
        m_area = m_io.Size.Y.Value * m_io.Size.Z.Value;
      }
      else if (m_io.Plane == VelocityIOPlane.XZ)
      {
        m_area = m_io.Size.X.Value * m_io.Size.Z.Value;
      }
      else
      {
        m_area = m_io.Size.X.Value * m_io.Size.Y.Value;
      }
    }

    /// <summary>
    /// Calculates the velocity.
    /// </summary>
    /// <param name="velocityUnit">Unit of the velocity.</param>
    private void calculateVelocity(string velocityUnit)
    {
      // Velocity is flow divided by area in SI units, so 0.5 m³/s through 2 m² gives 0.25 m/s. The
      // SI value is stored on m_io, and only the converted copy goes to the view as
      // "UpdatedVelocity".
      var velocity = m_io.AirFlowRate.Value / m_area;

      m_io.Velocity.Value = velocity;

      velocity = GetDisplayStringForUnits(velocity, "Velocity", getVelocityUnitString(VelocityUnit.M_S), velocityUnit);

      var data = new Dictionary<string, object>();

      data.Add("UpdatedVelocity", velocity);

      var eventArgs = CreateCommandEventArgs("UpdateVelocityWrtDimension", data);

      FireModelPropertyChanged(this, eventArgs);
    }

    /// <summary>
    /// Loads this instance.
    /// </summary>
    public override void Load()
    {
      // Load has to run before populateData or any handler that reads m_io. A value that is not a
      // VelocityIO, including null, is not assigned, and the exception below is thrown only if
      // m_io is still null.
      var inputObj = Context.GetDataItem("SelectedVelocityIO");

      if (inputObj is VelocityIO)
      {
        m_io = inputObj as VelocityIO;
      }

      if (m_io == null)
      {
        throw new Exception("Invalid Input Data");
      }

      // Clears the graphics selection before the dialog data is built and sent.
      CoolSimDocument.GraphicsEngine.DeselectAll();

      populateData();
    }

    /// <summary>
    /// Re-reads the current object, rebuilds every dialog value and fires "UpdateAndShowDialog"
    /// again, so it needs a prior successful Load.
    /// </summary>
    public void RefreshData()
    {
      populateData();
    }

    /// <summary>
    /// Populates the data.
    /// </summary>
    private void populateData()
    {
      // Records the object's current plane so that updatePlane compares against it rather than
      // against a plane left from an earlier edit.
      mprev_plane = m_io.Plane;

      // Translation holds the centre, so the start corner is centre minus half size: centre X 1.5
      // m with size X 1 m gives start 1.0 m. A face in a plane has zero size on the normal axis,
      // so its start there equals its centre.
      m_startX = m_io.Transform.Translation.X.Value - (m_io.Size.X.Value * 0.5);

      m_startY = m_io.Transform.Translation.Y.Value - (m_io.Size.Y.Value * 0.5);

      m_startZ = m_io.Transform.Translation.Z.Value - (m_io.Size.Z.Value * 0.5);

      m_dimX = m_io.Size.X.Value;

      m_dimY = m_io.Size.Y.Value;

      m_dimZ = m_io.Size.Z.Value;

      m_airFlowRateVal = m_io.AirFlowRate.Value;

      // The area must be set before the velocity lines below, which divide by m_area.
      calculateArea();

      m_unitVector = new NormalVectorComm();

      m_unitVector.Values = m_io.UnitVector.Values;


      // Each unit preference is seeded with its SI default and then replaced by the enum for the
      // preferred string. The enum lookups fall back to the same defaults for unrecognised
      // strings.
      m_lengthUnit = LengthUnit.M;
      var prefUnit = CoolSimApplication.GetPreferredUnitsForQuantity("Length", this.Context);
      m_lengthUnit = getLengthUnitEnum(prefUnit);


      m_tunit = TemperatureUnit.K;
      var temperatureUnit = CoolSimApplication.GetPreferredUnitsForQuantity("Temperature", this.Context);
      m_tunit = getTemperatureUnitEnum(temperatureUnit);

      m_funit = FlowRateUnit.M3_S;
      var flowRateUnit = CoolSimApplication.GetPreferredUnitsForQuantity("VolumeFlowRate", this.Context);
      m_funit = getFlowRateUnitEnum(flowRateUnit);

      m_punit = PressureUnit.PA;
      var pressureUnit = CoolSimApplication.GetPreferredUnitsForQuantity("Pressure", this.Context);
      m_punit = getPressureUnitEnum(pressureUnit);

      m_vunit = VelocityUnit.M_S;
      var velocityUnit = CoolSimApplication.GetPreferredUnitsForQuantity("Velocity", this.Context);
      m_vunit = getVelocityUnitEnum(velocityUnit);


      // Room size converted to the preferred length unit, sent to the view as "RangeValue".
      var range = getRange(prefUnit);

      // Stored lengths are in metres and are converted to the preferred length string for display.
      var startPositionX = GetDisplayStringForUnits(m_startX, "Length", getLengthUnitString(LengthUnit.M), prefUnit);
      var startPositionY = GetDisplayStringForUnits(m_startY, "Length", getLengthUnitString(LengthUnit.M), prefUnit);
      var startPositionZ = GetDisplayStringForUnits(m_startZ, "Length", getLengthUnitString(LengthUnit.M), prefUnit);
      m_startPosition = new TripletComm(startPositionX, startPositionY, startPositionZ);

      var dimX = GetDisplayStringForUnits(m_dimX, "Length", getLengthUnitString(LengthUnit.M), prefUnit);
      var dimY = GetDisplayStringForUnits(m_dimY, "Length", getLengthUnitString(LengthUnit.M), prefUnit);
      var dimZ = GetDisplayStringForUnits(m_dimZ, "Length", getLengthUnitString(LengthUnit.M), prefUnit);
      m_dimension = new TripletComm(dimX, dimY, dimZ);

      m_pressureVal = 0;
      m_airFlowRateVal = 0;
      m_airTempVal = 0;
      m_velocityVal = 0;

      // Each quantity is converted from its stored SI unit to the matching preferred unit string.
      m_pressureVal = GetDisplayStringForUnits(m_io.Pressure.Value, "Pressure", getPressureUnitString(PressureUnit.PA), pressureUnit);
      m_airFlowRateVal = GetDisplayStringForUnits(m_io.AirFlowRate.Value, "VolumeFlowRate", getFlowRateUnitString(FlowRateUnit.M3_S), flowRateUnit);
      m_airTempVal = GetDisplayStringForUnits(m_io.AirTemperature.Value, "Temperature", getTemperatureUnitString(TemperatureUnit.K), temperatureUnit);
      // Velocity is derived rather than read: flow in m³/s divided by m_area in m² gives m/s,
      // which is then converted to the preferred velocity unit.
      m_velocityVal = GetDisplayStringForUnits(m_io.AirFlowRate.Value / m_area, "Velocity", getVelocityUnitString(VelocityUnit.M_S), velocityUnit);

      m_isInlet = m_io.IsInlet;
      m_isOnRoom = m_io.IsOnRoom;
      m_isNormalToSurface = m_io.IsNormalToSurface;

      // The derived SI velocity is written back to m_io, so updateVelocityUnit can convert it
      // later without recomputing.
      m_io.Velocity.Value = m_io.AirFlowRate.Value / m_area;

      // One dictionary carries every dialog field. Values are in preferred units, except the
      // flags, the wall index and the direction vector.
      var data = new Dictionary<string, object>
      {
        {"VelocityIOName", m_io.Name},
        {"StartPosition", m_startPosition},
        {"Dimension", m_dimension},
        {"Unit", getLengthUnitString(m_lengthUnit)},
        {"Plane", getPlaneString(m_io.Plane)},
        {"RangeValue", range},
        {"PressureData", m_pressureVal},
        {"AirFlowRateData", m_airFlowRateVal},
        {"AirTempData", m_airTempVal},
        {"VelocityData", m_velocityVal},
        {"PressureUnit", getPressureUnitString(m_punit)},
        {"FlowRateUnit", getFlowRateUnitString(m_funit)},
        {"AirTempUnit", getTemperatureUnitString(m_tunit)},
        {"VelocityUnit", getVelocityUnitString(m_vunit)},
        {"UnitVectorData", m_unitVector},
        {"IOStatus", m_isInlet},
        {"OnRoomStatus", m_isOnRoom},
        {"OnRoomWallStartIndex", m_io.OnRoomWallStartIndex.Value},
        {"NormalToSurfaceStatus", m_isNormalToSurface},
        {"FlipAirFlowDirection", m_io.FlipFlowDirection.Value},
      };

      // Refreshes the object before the dialog event, so the refreshed object includes the
      // Velocity value just written.
      this.m_io.RefreshObject(this.Context);

      var eventArgs = CreateCommandEventArgs("UpdateAndShowDialog", data);

      FireModelPropertyChanged(this, eventArgs);

    }

    /// <summary>
    /// Updates the dimensionX unit.
    /// </summary>
    /// <param name="data">The data.</param>
    private void updatedimensionXUnit(Dictionary<string, object> data)
    {
      // Unit-change handlers like this one never modify m_io. They convert the stored metre value
      // into the newly selected unit and send it back for the field to redisplay. If the key is
      // missing or is not a string, nothing is sent.
      if (data.ContainsKey("dimensionXUnit") && (data["dimensionXUnit"] is string))
      {
        var updatedWithUnits = System.Convert.ToString(data["dimensionXUnit"]);

        var dimXUnit = GetDisplayStringForUnits(m_io.Size.X.Value, "Length", getLengthUnitString(LengthUnit.M), updatedWithUnits);

        data = new Dictionary<string, object>();

        data.Add("UpdatedDimXValue", dimXUnit);

        var eventArgs = CreateCommandEventArgs("UpdateDimensionXValue", data);

        FireModelPropertyChanged(this, eventArgs);
      }
    }

    /// <summary>
    /// Updates the  dimensionY unit.
    /// </summary>
    /// <param name="data">The data.</param>
    private void updatedimensionYUnit(Dictionary<string, object> data)
    {
      // Y counterpart of the handler above: it returns the stored Y size in the requested unit.
      if (data.ContainsKey("dimensionYUnit") && (data["dimensionYUnit"] is string))
      {
        var updatedWithUnits = System.Convert.ToString(data["dimensionYUnit"]);

        var dimYUnit = GetDisplayStringForUnits(m_io.Size.Y.Value, "Length", getLengthUnitString(LengthUnit.M), updatedWithUnits);

        data = new Dictionary<string, object>();

        data.Add("UpdatedDimYValue", dimYUnit);

        var eventArgs = CreateCommandEventArgs("UpdateDimensionYValue", data);

        FireModelPropertyChanged(this, eventArgs);
      }
    }


    /// <summary>
    /// Updates the dimensionZ unit.
    /// </summary>
    /// <param name="data">The data.</param>
    private void updatedimensionZUnit(Dictionary<string, object> data)
    {
      // Z counterpart: it returns the stored Z size in the requested unit.
      if (data.ContainsKey("dimensionZUnit") && (data["dimensionZUnit"] is string))
      {
        var updatedWithUnits = System.Convert.ToString(data["dimensionZUnit"]);

        var dimZUnit = GetDisplayStringForUnits(m_io.Size.Z.Value, "Length", getLengthUnitString(LengthUnit.M), updatedWithUnits);

        data = new Dictionary<string, object>();

        data.Add("UpdatedDimZValue", dimZUnit);

        var eventArgs = CreateCommandEventArgs("UpdateDimensionZValue", data);

        FireModelPropertyChanged(this, eventArgs);
      }
    }

    /// <summary>
    /// Updates the startXUnit
    /// </summary>
    /// <param name="data">The data.</param>
    private void updateInRoomStartXUnit(Dictionary<string, object> data)
    {
      // The start X is derived, not stored: it is centre minus half size in metres, converted into
      // the requested unit. Example: centre 1.5 m and size 1 m give a start of 1.0 m before
      // conversion.
      if (data.ContainsKey("startXUnit") && (data["startXUnit"] is string))
      {
        var updatedWithUnits = System.Convert.ToString(data["startXUnit"]);

        var startXUnit = GetDisplayStringForUnits(m_io.Transform.Translation.X.Value - (m_io.Size.X.Value * 0.5), "Length", getLengthUnitString(LengthUnit.M), updatedWithUnits);

        data = new Dictionary<string, object>();

        data.Add("UpdatedInRoomStartXValue", startXUnit);

        var eventArgs = CreateCommandEventArgs("UpdateInRoomStartXValue", data);

        FireModelPropertyChanged(this, eventArgs);
      }
    }

    /// <summary>
    /// Updates the startYUnit
    /// </summary>
    /// <param name="data">The data.</param>
    private void updateInRoomStartYUnit(Dictionary<string, object> data)
    {
      // Same derivation on the Y axis, returned as "UpdatedInRoomStartYValue".
      if (data.ContainsKey("startYUnit") && (data["startYUnit"] is string))
      {
        var updatedWithUnits = System.Convert.ToString(data["startYUnit"]);

        var startYUnit = (GetDisplayStringForUnits(m_io.Transform.Translation.Y.Value - (m_io.Size.Y.Value * 0.5), "Length", getLengthUnitString(LengthUnit.M), updatedWithUnits));

        data = new Dictionary<string, object>();

        data.Add("UpdatedInRoomStartYValue", startYUnit);

        var eventArgs = CreateCommandEventArgs("UpdateInRoomStartYValue", data);

        FireModelPropertyChanged(this, eventArgs);
      }
    }

    /// <summary>
    /// Updates the  startZUnit
    /// </summary>
    /// <param name="data">The data.</param>
    private void updateInRoomStartZUnit(Dictionary<string, object> data)
    {
      // Same derivation on the Z axis, returned as "UpdatedInRoomStartZValue".
      if (data.ContainsKey("startZUnit") && (data["startZUnit"] is string))
      {
        var updatedWithUnits = System.Convert.ToString(data["startZUnit"]);

        var startZUnit = GetDisplayStringForUnits(m_io.Transform.Translation.Z.Value - (m_io.Size.Z.Value * 0.5), "Length", getLengthUnitString(LengthUnit.M), updatedWithUnits);

        data = new Dictionary<string, object>();

        data.Add("UpdatedInRoomStartZValue", startZUnit);

        var eventArgs = CreateCommandEventArgs("UpdateInRoomStartZValue", data);

        FireModelPropertyChanged(this, eventArgs);
      }
    }

    /// <summary>
    /// Updates the air flow rateUnit
    /// </summary>
    /// <param name="data">The data.</param>
    private void updateAirFlowRateUnit(Dictionary<string, object> data)
    {
      // Converts the stored flow rate from m³/s into the selected unit for redisplay. The stored
      // flow and velocity are unchanged.
      if (data.ContainsKey("airFlowRateUnit") && (data["airFlowRateUnit"] is string))
      {
        var updatedWithUnits = System.Convert.ToString(data["airFlowRateUnit"]);

        var airFlowRateUnits = GetDisplayStringForUnits(m_io.AirFlowRate.Value, "VolumeFlowRate", getFlowRateUnitString(FlowRateUnit.M3_S), updatedWithUnits);

        data = new Dictionary<string, object>();

        data.Add("UpdatedAirFlowRate", airFlowRateUnits);

        var eventArgs = CreateCommandEventArgs("UpdateAirFlowRateValue", data);

        FireModelPropertyChanged(this, eventArgs);
      }
    }

    /// <summary>
    /// Updates the  velocityUnit
    /// </summary>
    /// <param name="data">The data.</param>
    private void updateVelocityUnit(Dictionary<string, object> data)
    {
      // Uses the SI velocity last stored on m_io by populateData, calculateVelocity,
      // updateAirFlowRate or updatePressureValue. It is not recomputed here.
      if (data.ContainsKey("velocityUnit") && (data["velocityUnit"] is string))
      {
        var updatedWithUnits = System.Convert.ToString(data["velocityUnit"]);

        var velocityUnit = GetDisplayStringForUnits(m_io.Velocity.Value, "Velocity", getVelocityUnitString(VelocityUnit.M_S), updatedWithUnits);

        data = new Dictionary<string, object>();

        data.Add("UpdatedVelocity", velocityUnit);

        var eventArgs = CreateCommandEventArgs("UpdateVelocityValue", data);

        FireModelPropertyChanged(this, eventArgs);
      }
    }

    /// <summary>
    /// Updates the  temperatureUnit
    /// </summary>
    /// <param name="data">The data.</param>
    private void updateTemperatureUnit(Dictionary<string, object> data)
    {
      // Temperature is stored in kelvin and is converted to the selected unit only for redisplay.
      if (data.ContainsKey("TemperatureUnit") && (data["TemperatureUnit"] is string))
      {
        var updatedWithUnits = System.Convert.ToString(data["TemperatureUnit"]);

        var updatedTemperature = GetDisplayStringForUnits(m_io.AirTemperature.Value, "Temperature", getTemperatureUnitString(TemperatureUnit.K), updatedWithUnits);

        data = new Dictionary<string, object>();

        data.Add("UpdatedTemperature", updatedTemperature);

        var eventArgs = CreateCommandEventArgs("UpdateTemperatureValue", data);

        FireModelPropertyChanged(this, eventArgs);
      }
    }

    /// <summary>
    /// Updates the  pressureUnit
    /// </summary>
    /// <param name="data">The data.</param>
    private void updatePressureUnit(Dictionary<string, object> data)
    {
      // Pressure is stored in pascals and is converted to the selected unit only for redisplay.
      if (data.ContainsKey("PressureUnit") && (data["PressureUnit"] is string))
      {
        var updatedWithUnits = System.Convert.ToString(data["PressureUnit"]);

        var updatedPressure = GetDisplayStringForUnits(m_io.Pressure.Value, "Pressure", getPressureUnitString(PressureUnit.PA), updatedWithUnits);

        data = new Dictionary<string, object>();

        data.Add("UpdatedPressure", updatedPressure);

        var eventArgs = CreateCommandEventArgs("UpdatePressureValue", data);

        FireModelPropertyChanged(this, eventArgs);
      }
    }

    /// <summary>
    /// Updates the  inRoomStartXValue
    /// </summary>
    /// <param name="data">The data.</param>
    private void updateInRoomStartXValue(Dictionary<string, object> data)
    {
      // Both the value and its unit must be present with the right types, otherwise nothing
      // changes. The start is converted to metres and the centre is set to half size plus start,
      // so the face moves and keeps its size.
      if (data.ContainsKey("InRoomStartXValue") && (data["InRoomStartXValue"] is double) && (data.ContainsKey("InRoomStartXUnit") && (data["InRoomStartXUnit"] is string)))
      {
        var updatedValue = (double)data["InRoomStartXValue"];

        var updatedWithUnits = System.Convert.ToString(data["InRoomStartXUnit"]);

        updatedValue = GetDisplayStringForUnits(updatedValue, "Length", updatedWithUnits, getLengthUnitString(LengthUnit.M));

        // Example: start 0.5 m with size X 2 m gives centre 1.5 m.
        m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + updatedValue;

        m_io.RefreshObject(this.Context);
      }
    }

    /// <summary>
    /// Updates the  inRoomStartYValue
    /// </summary>
    /// <param name="data">The data.</param>
    private void updateInRoomStartYValue(Dictionary<string, object> data)
    {
      // Y counterpart of the start X update: the Y size is kept and the centre moves.
      if (data.ContainsKey("InRoomStartYValue") && (data["InRoomStartYValue"] is double) && (data.ContainsKey("InRoomStartYUnit") && (data["InRoomStartYUnit"] is string)))
      {
        var updatedValue = (double)data["InRoomStartYValue"];

        var updatedWithUnits = System.Convert.ToString(data["InRoomStartYUnit"]);

        updatedValue = GetDisplayStringForUnits(updatedValue, "Length", updatedWithUnits, getLengthUnitString(LengthUnit.M));

        m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + updatedValue;

        m_io.RefreshObject(this.Context);
      }
    }

    /// <summary>
    /// Updates the  inRoomStartZValue
    /// </summary>
    /// <param name="data">The data.</param>
    private void updateInRoomStartZValue(Dictionary<string, object> data)
    {
      // Z counterpart of the start X update: the Z size is kept and the centre moves.
      if (data.ContainsKey("InRoomStartZValue") && (data["InRoomStartZValue"] is double) && (data.ContainsKey("InRoomStartZUnit") && (data["InRoomStartZUnit"] is string)))
      {
        var updatedValue = (double)data["InRoomStartZValue"];

        var updatedWithUnits = System.Convert.ToString(data["InRoomStartZUnit"]);

        updatedValue = GetDisplayStringForUnits(updatedValue, "Length", updatedWithUnits, getLengthUnitString(LengthUnit.M));

        m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + updatedValue;

        m_io.RefreshObject(this.Context);
      }
    }

    /// <summary>
    /// Updates the dimension X value.
    /// </summary>
    /// <param name="data">The data.</param>
    private void updateDimensionXValue(Dictionary<string, object> data)
    {
      // The guard checks the dimension, its unit and the velocity unit, but "StartXValue" and
      // "StartXUnit" are read without checks. If either is missing, the read throws and the
      // dispatcher drops the command before anything is written.
      if (data.ContainsKey("DimensionXValue") && (data["DimensionXValue"] is double) && (data.ContainsKey("DimensionXUnit")) && (data["DimensionXUnit"] is string) && (data.ContainsKey("VelocityUnit")) && (data["VelocityUnit"] is string))
      {
        var startXValue = (double)data["StartXValue"];

        var startXUnit = System.Convert.ToString(data["StartXUnit"]);

        // Converting the startX value in metre units
        startXValue = GetDisplayStringForUnits(startXValue, "Length", startXUnit, getLengthUnitString(LengthUnit.M));

        // A negative dimension is replaced by the stored size expressed in the incoming unit, and
        // the next conversion turns it back into the same metres, so the size stays unchanged.
        // Example: stored 2 m, unit "cm", input -1 ends as 2 m again.
        var updatedDimX = (double)data["DimensionXValue"];

        if (updatedDimX < 0)
        {
          updatedDimX = GetDisplayStringForUnits(m_io.Size.X.Value, "Length", getLengthUnitString(LengthUnit.M), System.Convert.ToString(data["DimensionXUnit"]));
        }

        // unit that is associated with the given value
        var updatedWithUnits = System.Convert.ToString(data["DimensionXUnit"]);

        // Converting the dimX value in metre units
        updatedDimX = GetDisplayStringForUnits(updatedDimX, "Length", updatedWithUnits, getLengthUnitString(LengthUnit.M));

        // The size is written before the centre, so the centre uses the new half size and the
        // start corner stays where the view put it.
        m_io.Size.X.Value = updatedDimX;

        // X position
        m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + startXValue;

        // The order matters: area from the new size, then velocity from that area, then on-room
        // repositioning, which can override the centre just set.
        calculateArea();

        calculateVelocity(data["VelocityUnit"].ToString());

        updatePositionsWRTDimension();

        m_io.RefreshObject(this.Context);
      }
    }

    /// <summary>
    /// Updates the dimension Y value.
    /// </summary>
    /// <param name="data">The data.</param>
    private void updateDimensionYValue(Dictionary<string, object> data)
    {
      // Y counterpart of updateDimensionXValue, with the same unchecked "StartYValue" and
      // "StartYUnit" reads and the same handling of a negative dimension.
      if (data.ContainsKey("DimensionYValue") && (data["DimensionYValue"] is double) && (data.ContainsKey("DimensionYUnit")) && (data["DimensionYUnit"] is string) && (data.ContainsKey("VelocityUnit")) && (data["VelocityUnit"] is string))
      {
        var startYValue = (double)data["StartYValue"];

        var startYUnit = System.Convert.ToString(data["StartYUnit"]);

        startYValue = GetDisplayStringForUnits(startYValue, "Length", startYUnit, getLengthUnitString(LengthUnit.M));

        var updatedDimY = (double)data["DimensionYValue"];

        if (updatedDimY < 0)
        {
          updatedDimY = GetDisplayStringForUnits(m_io.Size.Y.Value, "Length", getLengthUnitString(LengthUnit.M), System.Convert.ToString(data["DimensionYUnit"]));
        }

        var updatedWithUnits = System.Convert.ToString(data["DimensionYUnit"]);

        updatedDimY = GetDisplayStringForUnits(updatedDimY, "Length", updatedWithUnits, getLengthUnitString(LengthUnit.M));

        m_io.Size.Y.Value = updatedDimY;

        m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + startYValue;

        calculateArea();

        calculateVelocity(data["VelocityUnit"].ToString());

        updatePositionsWRTDimension();

        m_io.RefreshObject(this.Context);
      }
    }

    /// <summary>
    /// Updates the dimension Z value.
    /// </summary>
    /// <param name="data">The data.</param>
    private void updateDimensionZValue(Dictionary<string, object> data)
    {
      // Z counterpart of updateDimensionXValue, with the same unchecked "StartZValue" and
      // "StartZUnit" reads and the same handling of a negative dimension.
      if (data.ContainsKey("DimensionZValue") && (data["DimensionZValue"] is double) && (data.ContainsKey("DimensionZUnit")) && (data["DimensionZUnit"] is string) && (data.ContainsKey("VelocityUnit")) && (data["VelocityUnit"] is string))
      {
        var startZValue = (double)data["StartZValue"];

        var startZUnit = System.Convert.ToString(data["StartZUnit"]);

        startZValue = GetDisplayStringForUnits(startZValue, "Length", startZUnit, getLengthUnitString(LengthUnit.M));

        var updatedDimZ = (double)data["DimensionZValue"];

        if (updatedDimZ < 0)
        {
          updatedDimZ = GetDisplayStringForUnits(m_io.Size.Z.Value, "Length", getLengthUnitString(LengthUnit.M), System.Convert.ToString(data["DimensionZUnit"]));
        }

        var updatedWithUnits = System.Convert.ToString(data["DimensionZUnit"]);

        updatedDimZ = GetDisplayStringForUnits(updatedDimZ, "Length", updatedWithUnits, getLengthUnitString(LengthUnit.M));

        m_io.Size.Z.Value = updatedDimZ;

        m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + startZValue;

        calculateArea();

        calculateVelocity(data["VelocityUnit"].ToString());

        updatePositionsWRTDimension();

        m_io.RefreshObject(this.Context);
      }
    }

    /// <summary>
    /// Updates the  plane.
    /// </summary>
    /// <param name="data">The data.</param>
    private void updatePlane(Dictionary<string, object> data)
    {
      // Needs the new plane name and a length unit for each axis. Any missing or non-string entry
      // ends the command silently.
      if (!data.ContainsKey("Plane") || !(data["Plane"] is string) || !data.ContainsKey("DimXUnit") || !(data["DimXUnit"] is string) || !data.ContainsKey("DimYUnit") || !(data["DimYUnit"] is string) || !data.ContainsKey("DimZUnit") || !(data["DimZUnit"] is string))
      {
        return;
      }

      var prevPlane = getPlaneString(mprev_plane);
      var updatedPlane = System.Convert.ToString(data["Plane"]);

      // Choosing the current plane again changes nothing and sends no event.
      if (prevPlane == updatedPlane)
      {
        return;
      }

      // Only if user changes the plane

      if (updatedPlane == "YZ")
      {
        // A plane change moves the in-plane size that leaves the plane onto the axis that joins
        // it, and zeroes the new normal axis. Example: XY with size (2, 1, 0) switched to YZ
        // becomes (0, 1, 2).
        if (prevPlane == "XY")
        {
          var tempDimX = this.m_io.Size.X.Value;
          this.m_io.Size.X.Value = 0;
          this.m_io.Size.Z.Value = tempDimX;
        }
        else
        {
          // Here the previous plane is XZ: the X size moves to Y and X becomes the zero normal
          // axis, so (2, 0, 1) becomes (0, 2, 1).
          var tempDimX = this.m_io.Size.X.Value;
          this.m_io.Size.Y.Value = tempDimX;
          this.m_io.Size.X.Value = 0;
        }
      }
      else if (updatedPlane == "XZ")
      {
        // XY to XZ: the Y size moves to Z and Y is zeroed, so (2, 1, 0) becomes (2, 0, 1).
        if (prevPlane == "XY")
        {
          var tempDimY = this.m_io.Size.Y.Value;
          this.m_io.Size.Y.Value = 0;
          this.m_io.Size.Z.Value = tempDimY;
        }
        else
        {
          // YZ to XZ: the Y value is captured before Y is zeroed and then moved to X, so (0, 1, 2)
          // becomes (1, 0, 2).
          var tempDimY = this.m_io.Size.Y.Value;
          this.m_io.Size.Y.Value = 0;
          this.m_io.Size.X.Value = tempDimY;
        }
      }
      else
      {
        // The else branch handles "XY" and any other plane string, which getPlaneEnum also maps to
        // XY. From YZ, the Z size moves to X, so (0, 1, 2) becomes (2, 1, 0).
        if (prevPlane == "YZ")
        {
          var tempDimZ = this.m_io.Size.Z.Value;
          this.m_io.Size.X.Value = tempDimZ;
          this.m_io.Size.Z.Value = 0;
        }
        else
        {
          // From XZ, the Z size moves to Y, so (2, 0, 1) becomes (2, 1, 0).
          var tempDimZ = this.m_io.Size.Z.Value;
          this.m_io.Size.Y.Value = tempDimZ;
          this.m_io.Size.Z.Value = 0;
        }
      }

      // The tracked plane and the object's plane are updated together, so the next call swaps from
      // the right starting plane. The translation is left as it was.
      this.mprev_plane = getPlaneEnum(updatedPlane);
      this.m_io.Plane = getPlaneEnum(updatedPlane);
      this.m_io.RefreshObject(this.Context);

      // The new sizes go back in the units the view gave for each axis, in one "UpdateDimensions"
      // event.
      var velocityDimensions = new TripletComm(this.m_io.Size.X.Value, this.m_io.Size.Y.Value, this.m_io.Size.Z.Value);

      velocityDimensions.X.Value = GetDisplayStringForUnits(velocityDimensions.X.Value, "Length", getLengthUnitString(LengthUnit.M), data["DimXUnit"].ToString());
      velocityDimensions.Y.Value = GetDisplayStringForUnits(velocityDimensions.Y.Value, "Length", getLengthUnitString(LengthUnit.M), data["DimYUnit"].ToString());
      velocityDimensions.Z.Value = GetDisplayStringForUnits(velocityDimensions.Z.Value, "Length", getLengthUnitString(LengthUnit.M), data["DimZUnit"].ToString());

      data = new Dictionary<string, object>();

      data.Add("UpdatedVelocityDimesnions", velocityDimensions);

      var eventArgs = CreateCommandEventArgs("UpdateDimensions", data);

      FireModelPropertyChanged(this, eventArgs);
    }

    /// <summary>
    /// Updates the air flow rate.
    /// </summary>
    /// <param name="data">The data.</param>
    private void updateAirFlowRate(Dictionary<string, object> data)
    {
      // The guard covers only the flow value and its unit. "AirVelocityUnit" is read unchecked,
      // and a missing entry throws before m_io changes.
      if (data.ContainsKey("AirFlowRateValue") && (data["AirFlowRateValue"] is double) && (data.ContainsKey("AirFlowRateUnit")) && (data["AirFlowRateUnit"] is string))
      {
        var updatedValueAfu = (double)data["AirFlowRateValue"];

        var updatedWithUnitsAfu = System.Convert.ToString(data["AirFlowRateUnit"]);

        var airVelocityUnit = System.Convert.ToString(data["AirVelocityUnit"]);

        // Stored flow is in m³/s. The derived velocity uses the current m_area and is stored in
        // m/s, and only the converted copy is sent back.
        updatedValueAfu = GetDisplayStringForUnits(updatedValueAfu, "VolumeFlowRate", updatedWithUnitsAfu, getFlowRateUnitString(FlowRateUnit.M3_S));

        m_io.AirFlowRate.Value = updatedValueAfu;

        var velocity = m_io.AirFlowRate.Value / m_area;

        m_io.Velocity.Value = velocity;

        velocity = GetDisplayStringForUnits(velocity, "Velocity", getVelocityUnitString(VelocityUnit.M_S), airVelocityUnit);

        data = new Dictionary<string, object>();

        data.Add("UpdatedAirVelocity", velocity);

        var eventArgs = CreateCommandEventArgs("UpdateAirVelocityWrtFlowRate", data);

        FireModelPropertyChanged(this, eventArgs);
      }
    }

    /// <summary>
    /// Updates the pressure value.
    /// </summary>
    /// <param name="data">The data.</param>
    private void updatePressureValue(Dictionary<string, object> data)
    {
      // After the pressure is stored in pascals, velocity is recomputed from flow and area exactly
      // as in updateAirFlowRate; pressure does not enter that calculation. "AirVelocityUnit" is
      // read unchecked, and a missing entry throws before the pressure is stored.
      if (data.ContainsKey("PressureValue") && (data["PressureValue"] is double) && (data.ContainsKey("PressureUnit")) && (data["PressureUnit"] is string))
      {
        var updatedPressureValue = (double)data["PressureValue"];

        var updatedWithUnits = System.Convert.ToString(data["PressureUnit"]);

        var airVelocityUnit = System.Convert.ToString(data["AirVelocityUnit"]);

        updatedPressureValue = GetDisplayStringForUnits(updatedPressureValue, "Pressure", updatedWithUnits, getPressureUnitString(PressureUnit.PA));

        m_io.Pressure.Value = updatedPressureValue;

        var velocity = m_io.AirFlowRate.Value / m_area;

        m_io.Velocity.Value = velocity;

        velocity = GetDisplayStringForUnits(velocity, "Velocity", getVelocityUnitString(VelocityUnit.M_S), airVelocityUnit);

        data = new Dictionary<string, object>();

        data.Add("UpdatedAirVelocity", velocity);

        var eventArgs = CreateCommandEventArgs("UpdateAirVelocityWrtPressure", data);

        FireModelPropertyChanged(this, eventArgs);

      }
    }

    /// <summary>
    /// Gets the plane enum.
    /// </summary>
    /// <param name="plane">The plane.</param>
    private VelocityIOPlane getPlaneEnum(string plane)
    {
      // Unrecognised strings map to XY, matching the else branch in updatePlane.
      VelocityIOPlane planeEnum;

      switch (plane)
      {
        case "XY":
          planeEnum = VelocityIOPlane.XY;
          break;
        case "YZ":
          planeEnum = VelocityIOPlane.YZ;
          break;
        case "XZ":
          planeEnum = VelocityIOPlane.XZ;
          break;
        default:
          planeEnum = VelocityIOPlane.XY;
          break;
      }

      return planeEnum;
    }

    /// <summary>
    /// Gets the plane string.
    /// </summary>
    /// <param name="plane">The plane.</param>
    private string getPlaneString(VelocityIOPlane plane)
    {
      // updatePlane compares against these exact strings. A plane outside the three yields an
      // empty string.
      string planeString;

      switch (plane)
      {
        case VelocityIOPlane.XY:
          planeString = "XY";
          break;
        case VelocityIOPlane.YZ:
          planeString = "YZ";
          break;
        case VelocityIOPlane.XZ:
          planeString = "XZ";
          break;
        default:
          planeString = "";
          break;
      }

      return planeString;
    }

    /// <summary>
    /// Gets the length unit enum.
    /// </summary>
    /// <param name="unitString">The unit string.</param>
    private LengthUnit getLengthUnitEnum(string unitString)
    {
      // Matching is exact and case-sensitive. Any other string, including null, falls back to M.
      LengthUnit unit;
      switch (unitString)
      {
        case "m":
          unit = LengthUnit.M;
          break;
        case "cm":
          unit = LengthUnit.CM;
          break;
        case "mm":
          unit = LengthUnit.MM;
          break;
        case "ft":
          unit = LengthUnit.FT;
          break;
        case "in":
          unit = LengthUnit.IN;
          break;
        case "U":
          unit = LengthUnit.U;
          break;
        default:
          unit = LengthUnit.M;
          break;
      }
      return unit;
    }

    /// <summary>
    /// Gets the length unit string.
    /// </summary>
    /// <param name="unit">The unit.</param>
    private string getLengthUnitString(LengthUnit unit)
    {
      // Inverse of getLengthUnitEnum. Every member has a case, so the empty-string default is
      // reached only by an undefined enum value.
      string lengthString;

      switch (unit)
      {
        case LengthUnit.M:
          lengthString = "m";
          break;
        case LengthUnit.CM:
          lengthString = "cm";
          break;
        case LengthUnit.MM:
          lengthString = "mm";
          break;
        case LengthUnit.FT:
          lengthString = "ft";
          break;
        case LengthUnit.IN:
          lengthString = "in";
          break;
        case LengthUnit.U:
          lengthString = "U";
          break;
        default:
          lengthString = "";
          break;
      }

      return lengthString;
    }

    /// <summary>
    /// Gets the temperature unit enum.
    /// </summary>
    /// <param name="unitString">The unit string.</param>
    private TemperatureUnit getTemperatureUnitEnum(string unitString)
    {
      // Only the single-letter strings K, R, F and C are recognised; anything else becomes K.
      TemperatureUnit unit;
      switch (unitString)
      {
        case "K":
          unit = TemperatureUnit.K;
          break;
        case "R":
          unit = TemperatureUnit.R;
          break;
        case "F":
          unit = TemperatureUnit.F;
          break;
        case "C":
          unit = TemperatureUnit.C;
          break;
        default:
          unit = TemperatureUnit.K;
          break;
      }
      return unit;
    }

    /// <summary>
    /// Gets the temperature unit string.
    /// </summary>
    /// <param name="unit">The unit.</param>
    private string getTemperatureUnitString(TemperatureUnit unit)
    {
      // Inverse of getTemperatureUnitEnum. "K" is the stored unit used as source or target in
      // every temperature conversion in this class.
      string temperatureString;

      switch (unit)
      {
        case TemperatureUnit.K:

          temperatureString = "K";
          break;
        case TemperatureUnit.R:

          temperatureString = "R";
          break;
        case TemperatureUnit.F:

          temperatureString = "F";
          break;
        case TemperatureUnit.C:

          temperatureString = "C";
          break;
        default:

          temperatureString = "";
          break;
      }

      return temperatureString;
    }

    /// <summary>
    /// Gets the flow rate unit enum.
    /// </summary>
    /// <param name="unitString">The unit string.</param>
    private FlowRateUnit getFlowRateUnitEnum(string unitString)
    {
      // Only "cfm" and "m3/s" are recognised. Everything else gives M3_S, the same result as the
      // second test.
      if (unitString == "cfm")
      {
        return FlowRateUnit.CFM;
      }

      if (unitString == "m3/s")
      {
        return FlowRateUnit.M3_S;
      }

      return FlowRateUnit.M3_S;
    }

    /// <summary>
    /// Gets the flow rate unit string.
    /// </summary>
    /// <param name="unit">The unit.</param>
    private string getFlowRateUnitString(FlowRateUnit unit)
    {
      // "m3/s" is the stored unit for every flow conversion in this class, so it must stay in step
      // with getFlowRateUnitEnum.
      string flowRateString;

      switch (unit)
      {
        case FlowRateUnit.CFM:

          flowRateString = "cfm";
          break;
        case FlowRateUnit.M3_S:

          flowRateString = "m3/s";
          break;
        default:

          flowRateString = "";
          break;
      }

      return flowRateString;
    }

    /// <summary>
    /// Gets the pressure unit enum.
    /// </summary>
    /// <param name="unitString">The unit string.</param>
    private PressureUnit getPressureUnitEnum(string unitString)
    {
      // Exact, case-sensitive match, including the space in "in H2O". Unknown strings give PA.
      switch (unitString)
      {
        case "Pa":
          return PressureUnit.PA;

        case "mmHg":
          return PressureUnit.MMHG;

        case "in H2O":
          return PressureUnit.INH2O;

        case "lbf/in2":
          return PressureUnit.LBF_IN2;

        case "lbf/ft2":
          return PressureUnit.LBF_FT2;

        default:
          return PressureUnit.PA;
      }
    }

    /// <summary>
    /// Gets the pressure unit string.
    /// </summary>
    /// <param name="unit">The unit.</param>
    private string getPressureUnitString(PressureUnit unit)
    {
      // Inverse of getPressureUnitEnum. "Pa" is the stored unit for every pressure conversion in
      // this class.
      string PressureString;

      switch (unit)
      {
        case PressureUnit.PA:

          PressureString = "Pa";
          break;
        case PressureUnit.MMHG:

          PressureString = "mmHg";
          break;
        case PressureUnit.INH2O:

          PressureString = "in H2O";
          break;
        case PressureUnit.LBF_IN2:

          PressureString = "lbf/in2";
          break;
        case PressureUnit.LBF_FT2:

          PressureString = "lbf/ft2";
          break;
        default:

          PressureString = "";
          break;
      }

      return PressureString;
    }

    /// <summary>
    /// Returns the room size converted to the preferred unit, with First, Second and Third holding
    /// X, Y and Z.
    /// </summary>
    private CBTriple<double> getRange(string prefferedUnit)
    {
      // Fetches the room from the current root document again instead of using m_room.
      var room = ((CoolSimDoc)Context.CurrentRootDocument).GetRoom();

      var range = new CBTriple<double>()
      {
        First = GetDisplayStringForUnits(room.Size.X.Value, "Length",
                getLengthUnitString(LengthUnit.M), prefferedUnit),
        Second = GetDisplayStringForUnits(room.Size.Y.Value, "Length",
                getLengthUnitString(LengthUnit.M), prefferedUnit),
        Third = GetDisplayStringForUnits(room.Size.Z.Value, "Length",
                getLengthUnitString(LengthUnit.M), prefferedUnit)
      };

      return range;
    }

    /// <summary>
    /// Gets the velocity unit string.
    /// </summary>
    /// <param name="unit">The unit.</param>
    private string getVelocityUnitString(VelocityUnit unit)
    {
      // "m/s" is the stored unit for every velocity conversion. The other strings matter for the
      // preference round trip.
      string velocityString;

      switch (unit)
      {
        case VelocityUnit.FT_MIN:

          velocityString = "ft/min";
          break;
        case VelocityUnit.M_S:

          velocityString = "m/s";
          break;
        case VelocityUnit.FT_S:

          velocityString = "ft/s";
          break;
        default:
          velocityString = "";
          break;
      }

      return velocityString;
    }

    /// <summary>
    /// Gets the velocity unit enum.
    /// </summary>
    /// <param name="unitString">The unit string.</param>
    private VelocityUnit getVelocityUnitEnum(string unitString)
    {
      // Unknown strings fall back to M_S, the unit that velocity is stored in.
      switch (unitString)
      {
        case "ft/min":
          return VelocityUnit.FT_MIN;

        case "m/s":
          return VelocityUnit.M_S;

        case "ft/s":
          return VelocityUnit.FT_S;

        default:
          return VelocityUnit.M_S;
      }
    }

    /// <summary>
    /// Runs after a dimension change, once the new size and centre are in place. For an on-room
    /// object it re-applies the wall placement from updatePositions, so the face stays on its wall
    /// at the new size.
    /// </summary>
    private void updatePositionsWRTDimension()
    {
      if (m_io.IsOnRoom && m_io.OnRoomWallStartIndex.Value == 1)
      {
        if (m_io.Plane == VelocityIOPlane.XY)
        {
          m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + 0;
          m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + 0;
          m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + m_room.Size.Z.Value;
        }

        if (m_io.Plane == VelocityIOPlane.YZ)
        {
          m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + m_room.Size.X.Value;
          m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + 0;
          m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + 0;
        }

        if (m_io.Plane == VelocityIOPlane.XZ)
        {
          m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + 0;
          m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + m_room.Size.Y.Value;
          m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + 0;
        }
      }

      if (m_io.IsOnRoom && m_io.OnRoomWallStartIndex.Value == 0)
      {
        if (m_io.Plane == VelocityIOPlane.XY)
        {
          m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + 0;
          m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + 0;
          m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + 0;
        }

        if (m_io.Plane == VelocityIOPlane.YZ)
        {
          m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + 0;
          m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + 0;
          m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + 0;
        }

        if (m_io.Plane == VelocityIOPlane.XZ)
        {
          m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + 0;
          m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + 0;
          m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + 0;
        }
      }

      // For a free object, the start corner is recomputed from the centre and the centre is
      // rebuilt as half size plus that start, which keeps the same position. If any start
      // coordinate is negative, the method returns here without the refresh below; the dimension
      // handlers that call it refresh afterwards.
      if (m_io.IsOnRoom == false)
      {
        double startXValue = this.m_io.Transform.Translation.X.Value - (m_io.Size.X.Value * 0.5);
        double startYValue = this.m_io.Transform.Translation.Y.Value - (m_io.Size.Y.Value * 0.5);
        double startZValue = this.m_io.Transform.Translation.Z.Value - (m_io.Size.Z.Value * 0.5);

        if (startXValue < 0 || startYValue < 0 || startZValue < 0) return;

        m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + startXValue;

        m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + startYValue;

        m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + startZValue;
      }

      this.m_io.RefreshObject(this.Context);
    }

    /// <summary>
    /// Moves the object so its start corner matches the three values from the view, each converted
    /// to metres with its own unit; the size is unchanged. There are no key or type checks, and any
    /// missing entry or non-double value throws before the first translation is written.
    /// </summary>
    private void updatePositionsWRTInletOrOutlet(Dictionary<string, object> data)
    {
      var startXValue = (double)data["InRoomStartX"];

      var startYValue = (double)data["InRoomStartY"];

      var startZValue = (double)data["InRoomStartZ"];

      startXValue = GetDisplayStringForUnits(startXValue, "Length", data["InRoomStartXUnit"].ToString(), getLengthUnitString(LengthUnit.M));

      startYValue = GetDisplayStringForUnits(startYValue, "Length", data["InRoomStartYUnit"].ToString(), getLengthUnitString(LengthUnit.M));

      startZValue = GetDisplayStringForUnits(startZValue, "Length", data["InRoomStartZUnit"].ToString(), getLengthUnitString(LengthUnit.M));

      m_io.Transform.Translation.X.Value = (m_io.Size.X.Value * 0.5) + startXValue;

      m_io.Transform.Translation.Y.Value = (m_io.Size.Y.Value * 0.5) + startYValue;

      m_io.Transform.Translation.Z.Value = (m_io.Size.Z.Value * 0.5) + startZValue;

      m_io.RefreshObject(this.Context);
    }

    /// <summary>
    /// Updates the name.
    /// </summary>
    /// <param name="data">The data.</param>
    private void updateName(Dictionary<string, object> data)
    {
      // A missing or non-string name does nothing. An empty name is rejected with an "InValid"
      // event and the current name stays. Any other name is passed through paraAllignedName before
      // it is stored.
      if (data.ContainsKey("VelocityIOName") && (data["VelocityIOName"] is string))
      {
        var velocityIOName = (string)data["VelocityIOName"];

        if (velocityIOName == "")
        {
          var eventArgs = CreateCommandEventArgs("InValid", new Dictionary<string, object> { });

          FireModelPropertyChanged(this, eventArgs);

          return;
        }

        m_io.Name = paraAllignedName(velocityIOName);
      }
    }
  }
}
