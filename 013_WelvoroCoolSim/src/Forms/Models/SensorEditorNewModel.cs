/*
 * Backs the sensor editor in which each start axis has its own unit. Load or RefreshData fills the
 * dialog through populateData with the sensor's name, its start corner (centre minus half size) in
 * the preferred unit, and the room size as the range. The view's commands come back through
 * HandleCommandEvent: per-axis unit changes return that axis's value and slider bounds recomputed
 * from the sensor, and UpdatePosition moves the sensor only when the corner differs from what is
 * shown. UpdateName renames the sensor, and ReloadData answers with the current corner in the
 * given units. Moves and renames mark the root document changed.
 */
#region Namespaces

using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Singletons;
using System;
using System.Collections.Generic;

#endregion

namespace Welvoro.CoolSim.Forms.Models
{
    public class SensorEditorNewModel : ModelBase
    {

        #region Data members

        /// <summary>
        /// Sensor under edit, set only by Load; all handlers read its transform and size directly.
        /// </summary>
        private Welvoro.CoolSim.Comms.Sensor m_sensor;
        /// <summary>
        /// Room taken from the root document at construction and used for the per-axis slider
        /// bounds; getRange reads the room afresh instead.
        /// </summary>
        private Welvoro.CoolSim.Comms.Room m_room;
        /// <summary>
        /// Unit of the whole-dialog values, set from the preferred unit in populateData.
        /// </summary>
        private LengthUnit m_lengthUnit;
        /// <summary>
        /// Previous unit, read as the source when updateValuesWithRespectToUnit rescales
        /// m_startPosition.
        /// </summary>
        private LengthUnit m_lastLengthUnit;
        /// <summary>
        /// Start corner as last sent in UpdateAndShowDialog, held in m_lengthUnit.
        /// </summary>
        private TripletComm m_startPosition;

        #endregion

        #region Constructor

        public SensorEditorNewModel(ICommContext context) : base(context)
        {
            // The root document must be a CoolSimDoc when the model is built; otherwise the cast
            // yields null and GetRoom throws before Load is ever reached.
            m_room = (context.CurrentRootDocument as CoolSimDoc).GetRoom();
        }

        #endregion

        #region Method overrides

        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            try
            {
                // Handlers index their required keys directly, so a missing key throws and is
                // reported by the catch below rather than ignored.
                switch (args.CommandName)
                {
                    case "UpdatePosition":
                        updatePosition(args.Data);
                        break;

                    case "UpdateStartXUnit":
                        updateStartXUnit(args.Data);
                        break;

                    case "UpdateStartYUnit":
                        updateStartYUnit(args.Data);
                        break;

                    case "UpdateStartZUnit":
                        updateStartZUnit(args.Data);
                        break;

                    case "UpdateName":
                        updateName(args.Data);
                        break;

                    case "ReloadData":
                        reloadData(args.Data);
                        break;
                }
               
            }
            catch (Exception ex)
            {
                ((MessageLibrary)CoolSimApplication["Messages"]).AddException(ex, Context);
            }
        }

        #endregion

        #region Data processing

        public override void Load()
        {
            // A non-Sensor item leaves m_sensor unchanged, and the exception for a null sensor is
            // not caught here.
            var data = Context.GetDataItem("SelectedSensor");
            if (data is Welvoro.CoolSim.Comms.Sensor)
                m_sensor = data as Welvoro.CoolSim.Comms.Sensor;
            if (m_sensor == null)
                throw new Exception("Invalid Input Data");
            populateData();
        }

        /// <summary>
        /// Repeats the dialog fill from the sensor's current state without re-reading the
        /// selection, so Load must have run first.
        /// </summary>
        public void RefreshData()
        {
            populateData();
        }

        private void populateData()
        {
            Double startX = 0, startZ = 0, startY = 0;
            // On the first populate after initialisation, Y is set to initY. The flag is then
            // cleared. Y is always shown as centre minus half size, like X and Z.
            if (m_sensor.SensorInitialised)
            {
                m_sensor.Transform.Translation.Y.Value = m_sensor.initY;
                startY = m_sensor.Transform.Translation.Y.Value - m_sensor.Size.Y.Value * 0.5;
                m_sensor.SensorInitialised = false;
            }
            else
            {
                startY = m_sensor.Transform.Translation.Y.Value - m_sensor.Size.Y.Value * 0.5;
            }
            // X and Z use the same centre-minus-half-size rule: centre 3.0 with size 0.5 gives a
            // start of 2.75.
            startX = m_sensor.Transform.Translation.X.Value - m_sensor.Size.X.Value * 0.5;
            startZ = m_sensor.Transform.Translation.Z.Value - m_sensor.Size.Z.Value * 0.5;
            // An unknown preferred unit string maps the enum to metres while the raw string still
            // feeds the conversions and the range.
            String length = CoolSimApplication.GetPreferredUnitsForQuantity(PHYSICALQUANTITIES.Length, Context);
            m_lengthUnit = getLengthUnitEnum(length);

            CBTriple<Double> range = getRange(length);
            Double _startX = GetDisplayStringForUnits(startX, PHYSICALQUANTITIES.Length, getLengthUnitString(LengthUnit.M), length);
            Double _startY = GetDisplayStringForUnits(startY, PHYSICALQUANTITIES.Length, getLengthUnitString(LengthUnit.M), length);
            Double _startZ = GetDisplayStringForUnits(startZ, PHYSICALQUANTITIES.Length, getLengthUnitString(LengthUnit.M), length);
            m_startPosition = new TripletComm(_startX, _startY, _startZ);
            var data = new Dictionary<String, Object>()
            {
                { "SensorName", m_sensor.Name },
                { "StartPosition", m_startPosition },
                { "Unit", getLengthUnitString(m_lengthUnit) },
                { "RangeValue", range }
            };
            var args = this.CreateCommandEventArgs("UpdateAndShowDialog", data);
            this.FireModelPropertyChanged(this, args);
        }

        private void updateStartXUnit(Dictionary<string, object> data)
        {
            // StartXUnit is required, and a missing key throws; ToString means a non-string value
            // is used by its text form.
            String startXuUnit = (data["StartXUnit"]).ToString();
            //Start X
            Double currentStartX = m_sensor.Transform.Translation.X.Value - m_sensor.Size.X.Value * 0.5;
            // The start is rebuilt from the sensor's metre values rather than from the last value
            // shown, so switching this axis's unit does not compound rounding.
            Double updatedX = GetDisplayStringForUnits(currentStartX, PHYSICALQUANTITIES.Length, getLengthUnitString(LengthUnit.M), startXuUnit);
            //Size X (Track Bar Range)
            Double updatedSizeX = GetDisplayStringForUnits(m_room.Size.X.Value, PHYSICALQUANTITIES.Length, getLengthUnitString(LengthUnit.M), startXuUnit);
            // The incoming payload is replaced, so the reply carries only the two new values.
            data = new Dictionary<String, Object>();
            data.Add("UpdatedStartXValue", updatedX);
            data.Add("UpdatedStartXTrackBarRange", updatedSizeX);
            var args = this.CreateCommandEventArgs("UpdateStartXValue", data);
            this.FireModelPropertyChanged(this, args);
        }

        private void updateStartYUnit(Dictionary<string, object> data)
        {
            // Same as the X case, plus a lower slider bound taken from the room's supply plenum
            // height and converted into the Y unit.
            String startYUnit = (data["StartYUnit"]).ToString();
            //Start Y
            Double currentStartY = m_sensor.Transform.Translation.Y.Value - m_sensor.Size.Y.Value * 0.5;
            Double updatedY = GetDisplayStringForUnits(currentStartY, PHYSICALQUANTITIES.Length, getLengthUnitString(LengthUnit.M), startYUnit);
            //Size Y (Track Bar Range)
            Double updatedSizeY = GetDisplayStringForUnits(m_room.Size.Y.Value, PHYSICALQUANTITIES.Length, getLengthUnitString(LengthUnit.M), startYUnit);
            //Size Y (Track Bar Lower Range)
            Double updatedSizeYLower = GetDisplayStringForUnits(m_room.SupplyPlenumHeight.Value, PHYSICALQUANTITIES.Length, getLengthUnitString(LengthUnit.M), startYUnit);
            data = new Dictionary<String, Object>();
            data.Add("UpdatedStartYValue", updatedY);
            data.Add("UpdatedStartYTrackBarRange", updatedSizeY);
            data.Add("UpdatedStartYTrackBarLowerRange", updatedSizeYLower);
            var args = this.CreateCommandEventArgs("UpdateStartYValue", data);
            this.FireModelPropertyChanged(this, args);
        }

        private void updateStartZUnit(Dictionary<string, object> data)
        {
            // Z mirrors X: the start and the room size in Z are converted from metres into the Z
            // unit and replied as UpdateStartZValue.
            String startZUnit = (data["StartZUnit"]).ToString();
            //Start Z
            Double currentStartZ = m_sensor.Transform.Translation.Z.Value - m_sensor.Size.Z.Value * 0.5;
            Double updatedZ = GetDisplayStringForUnits(currentStartZ, PHYSICALQUANTITIES.Length, getLengthUnitString(LengthUnit.M), startZUnit);
            //Size Z (Track Bar Range)
            Double updatedSizeZ = GetDisplayStringForUnits(m_room.Size.Z.Value, PHYSICALQUANTITIES.Length, getLengthUnitString(LengthUnit.M), startZUnit);
            data = new Dictionary<String, Object>();
            data.Add("UpdatedStartZValue", updatedZ);
            data.Add("UpdatedStartZTrackBarRange", updatedSizeZ);
            var args = this.CreateCommandEventArgs("UpdateStartZValue", data);
            this.FireModelPropertyChanged(this, args);
        }

        /// <summary>
        /// Maps the six known unit strings to the enum; any other string, null included, falls to
        /// metres.
        /// </summary>
        private LengthUnit getLengthUnitEnum(String unitString)
        {
            switch (unitString)
            {
                case "m":
                    return LengthUnit.M;
                case "cm":
                    return LengthUnit.CM;
                case "mm":
                    return LengthUnit.MM;
                case "ft":
                    return LengthUnit.FT;
                case "in":
                    return LengthUnit.IN;
                case "U":
                    return LengthUnit.U;
                default:
                    return LengthUnit.M;
            }
        }

        /// <summary>
        /// Inverse of getLengthUnitEnum for the six defined values; only an undefined enum value
        /// returns the empty string.
        /// </summary>
        private String getLengthUnitString(LengthUnit unit)
        {
            switch (unit)
            {
                case LengthUnit.M:
                    return "m";
                case LengthUnit.CM:
                    return "cm";
                case LengthUnit.MM:
                    return "mm";
                case LengthUnit.FT:
                    return "ft";
                case LengthUnit.IN:
                    return "in";
                case LengthUnit.U:
                    return "U";
                default:
                    return "";
            }
        }

        /// <summary>
        /// Whole-dialog rescale: the cached start position goes from m_lastLengthUnit into
        /// m_lengthUnit after rounding to four places. The reply adds the preferred unit and a
        /// conversion factor for one metre in m_lengthUnit, 100 for cm. Any exception here is
        /// caught and dropped, so no ReloadData is sent and nothing is reported.
        /// </summary>
        private void updateValuesWithRespectToUnit()
        {
            try
            {
                String preffUnit = CoolSimApplication.GetPreferredUnitsForQuantity(PHYSICALQUANTITIES.Length, Context);
                CBTriple<Double> range = getRange(getLengthUnitString(m_lengthUnit));
                Double _conversionFactor = GetDisplayStringForUnits(1.0, PHYSICALQUANTITIES.Length, getLengthUnitString(LengthUnit.M), getLengthUnitString(m_lengthUnit));
                m_startPosition.X.Value = GetDisplayStringForUnits(Math.Round(Convert.ToDouble(m_startPosition.X.Value), 4), PHYSICALQUANTITIES.Length, getLengthUnitString(m_lastLengthUnit), getLengthUnitString(m_lengthUnit));
                m_startPosition.Y.Value = GetDisplayStringForUnits(Math.Round(Convert.ToDouble(m_startPosition.Y.Value), 4), PHYSICALQUANTITIES.Length, getLengthUnitString(m_lastLengthUnit), getLengthUnitString(m_lengthUnit));
                m_startPosition.Z.Value = GetDisplayStringForUnits(Math.Round(Convert.ToDouble(m_startPosition.Z.Value), 4), PHYSICALQUANTITIES.Length, getLengthUnitString(m_lastLengthUnit), getLengthUnitString(m_lengthUnit));
                var data = new Dictionary<String, Object>()
                {
                    { "StartPosition", m_startPosition },
                    { "RangeValue", range },
                    { "PreferredUnit", preffUnit },
                    { "ConversionFactor",  _conversionFactor}
                };
                var args = this.CreateCommandEventArgs("ReloadData", data);
                this.FireModelPropertyChanged(this, args);
            }
            catch {

            }
        }

        /// <summary>
        /// Room size per axis, converted from metres into the given unit, with First, Second and
        /// Third carrying X, Y and Z.
        /// </summary>
        private CBTriple<Double> getRange(String prefferedUnit)
        {
            Room room = (Context.CurrentRootDocument as CoolSimDoc).GetRoom();
            CBTriple<Double> range = new CBTriple<double>();
            range.First = GetDisplayStringForUnits(room.Size.X.Value, PHYSICALQUANTITIES.Length, getLengthUnitString(LengthUnit.M), prefferedUnit);
            range.Second = GetDisplayStringForUnits(room.Size.Y.Value, PHYSICALQUANTITIES.Length, getLengthUnitString(LengthUnit.M), prefferedUnit);
            range.Third = GetDisplayStringForUnits(room.Size.Z.Value, PHYSICALQUANTITIES.Length, getLengthUnitString(LengthUnit.M), prefferedUnit);
            return range;
        }

        private void updatePosition(Dictionary<string, object> data)
        {
            // A payload without a TripletComm Position does nothing; otherwise SensorStartXUnit,
            // SensorStartYUnit and SensorStartZUnit must all be present.
            if (data.ContainsKey("Position") && data["Position"] is TripletComm)
            {
                // The base length unit is the source unit when the sensor's current corner is
                // converted for the comparison below.
                String unit = UnitsManager.Instance.GetQuantityBaseUnits(PHYSICALQUANTITIES.Length);
                String prefUnit = getLengthUnitString(m_lengthUnit);
                TripletComm offsetPt = (data["Position"] as TripletComm);
                // The boxes filled as the editor opens and on OK send back the place it has, rounded
                // as they show it in their units: only a move moves the sensor and marks.
                if (offsetPt.X.Value == GetDisplayStringForUnits(m_sensor.Transform.Translation.X.Value - m_sensor.Size.X.Value * 0.5, PHYSICALQUANTITIES.Length, unit, data["SensorStartXUnit"].ToString())
                    && offsetPt.Y.Value == GetDisplayStringForUnits(m_sensor.Transform.Translation.Y.Value - m_sensor.Size.Y.Value * 0.5, PHYSICALQUANTITIES.Length, unit, data["SensorStartYUnit"].ToString())
                    && offsetPt.Z.Value == GetDisplayStringForUnits(m_sensor.Transform.Translation.Z.Value - m_sensor.Size.Z.Value * 0.5, PHYSICALQUANTITIES.Length, unit, data["SensorStartZUnit"].ToString())) return;
                // Past the check, each axis goes from its own unit into metres, written into the
                // view's triplet in place, so the caller's object holds metres afterwards.
                offsetPt.X.Value = GetDisplayStringForUnits(offsetPt.X.Value, PHYSICALQUANTITIES.Length, data["SensorStartXUnit"].ToString(), getLengthUnitString(LengthUnit.M));
                offsetPt.Y.Value = GetDisplayStringForUnits(offsetPt.Y.Value, PHYSICALQUANTITIES.Length, data["SensorStartYUnit"].ToString(), getLengthUnitString(LengthUnit.M));
                offsetPt.Z.Value = GetDisplayStringForUnits(offsetPt.Z.Value, PHYSICALQUANTITIES.Length, data["SensorStartZUnit"].ToString(), getLengthUnitString(LengthUnit.M));
                m_sensor.UpdateSensorPosition(offsetPt, Context);
                // The document is marked changed only when the values differed from the current
                // place.
                Context.CurrentRootDocument.DocumentHasChanged(Context);
            }
        }

        private void updateName(Dictionary<string, object> data)
        {
            if (data.ContainsKey("SensorName") && data["SensorName"] is String)
            {
                String sensorName = (String)data["SensorName"];
                // Only the exact empty string is rejected with InValid, leaving the name as it
                // was.
                if (sensorName == "")
                {
                    var args_ = this.CreateCommandEventArgs("InValid", new Dictionary<String, Object>());
                    this.FireModelPropertyChanged(this, args_);
                }
                else
                {
                    // Non-empty names pass through ModelBase.paraAllignedName before being stored.
                    m_sensor.Name = ModelBase.paraAllignedName(sensorName);
                    Context.CurrentRootDocument.DocumentHasChanged(Context);
                }
            }
            // Refresh fires whatever the outcome, even with no SensorName key.
            var args = this.CreateCommandEventArgs("Refresh", new Dictionary<String, Object>());
            this.FireModelPropertyChanged(this, args);
        }

        /// <summary>
        /// Echoes the incoming dictionary back under the same command name with CurrentPosition and
        /// SensorName added, the corner recomputed from the sensor in each axis's unit. If the
        /// payload already holds either key, Add throws and HandleCommandEvent reports it.
        /// </summary>
        private void reloadData(Dictionary<string, object> data)
        {
            TripletComm startData = new TripletComm();
            String sensorNameData = m_sensor.Name;
            startData.X.Value = GetDisplayStringForUnits(m_sensor.Transform.Translation.X.Value - m_sensor.Size.X.Value * 0.5, PHYSICALQUANTITIES.Length, getLengthUnitString(LengthUnit.M), data["SensorStartXUnit"].ToString());
            startData.Y.Value = GetDisplayStringForUnits(m_sensor.Transform.Translation.Y.Value - m_sensor.Size.Y.Value * 0.5, PHYSICALQUANTITIES.Length, getLengthUnitString(LengthUnit.M), data["SensorStartYUnit"].ToString());
            startData.Z.Value = GetDisplayStringForUnits(m_sensor.Transform.Translation.Z.Value - m_sensor.Size.Z.Value * 0.5, PHYSICALQUANTITIES.Length, getLengthUnitString(LengthUnit.M), data["SensorStartZUnit"].ToString());
            data.Add("CurrentPosition", startData);
            data.Add("SensorName", sensorNameData);
            var args = this.CreateCommandEventArgs("ReloadData", data);
            this.FireModelPropertyChanged(this, args);
        }

        #endregion

        #region Enum

        /// <summary>
        /// Values 0 to 5 each map one-to-one to a unit string in getLengthUnitString and back in
        /// getLengthUnitEnum.
        /// </summary>
        private enum LengthUnit
        {
            M = 0,
            CM = 1,
            MM = 2,
            FT = 3,
            IN = 4,
            U = 5
        }

        #endregion

    }
}
