/*
 * Backs a sensor editor dialog. Load takes the selected sensor from the context and sends the view
 * an UpdateAndShowDialog payload. That payload holds the sensor's name, its start corner (centre
 * minus half size) in the preferred length unit, that unit, and the room size as the range. The
 * view then sends commands back through HandleCommandEvent: a unit change rescales the cached
 * start position and range and fires ReloadData, and a name edit either renames the sensor or
 * reports InValid. Apply and start-value commands convert the typed corner back and move the
 * sensor. Load must run first, since every handler reads m_sensor and the unit and start fields it
 * sets.
 */
#region Namespaces

using System;
using System.Collections.Generic;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Singletons;

#endregion

namespace Welvoro.CoolSim.Forms.Models
{
    public class SensorEditorModel : ModelBase
    {

        #region Data members

        /// <summary>
        /// Sensor under edit, set only by Load; every command handler dereferences it.
        /// </summary>
        private Welvoro.CoolSim.Comms.Sensor m_sensor;
        /// <summary>
        /// Unit the dialog currently shows lengths in; set from the preferred unit on populate and
        /// replaced on each UpdateUnit.
        /// </summary>
        private LengthUnit m_lengthUnit;
        /// <summary>
        /// Unit in force before the latest UpdateUnit, used as the source unit when the cached
        /// start position is rescaled.
        /// </summary>
        private LengthUnit m_lastLengthUnit;
        /// <summary>
        /// Start corner as last shown, held in m_lengthUnit and rescaled in place on unit changes
        /// rather than rebuilt from the sensor.
        /// </summary>
        private TripletComm m_startPosition;

        #endregion

        #region Constructor

        public SensorEditorModel(ICommContext context) : base(context)
        {
        }

        #endregion

        #region Method overrides

        /// <summary>
        /// Unknown command names are ignored. Any exception is reported through the application
        /// messages and not rethrown.
        /// </summary>
        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            try
            {
                // Each command passes its payload dictionary on unchanged; a null payload makes
                // the handlers throw on ContainsKey, which the catch below reports.
                switch (args.CommandName)
                {
                    case "ApplyData":
                        applyData(args.Data);
                        break;

                    case "UpdateUnit":
                        updateUnit(args.Data);
                        break;

                    case "UpdateStartValues":
                        updateStartValues(args.Data);
                        break;

                    case "UpdateName":
                        updateName(args.Data);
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
            // An item that is not a Sensor leaves m_sensor as it was; if it is still null the load
            // fails with an exception that this method does not catch.
            var data = Context.GetDataItem("SelectedSensor");
            if (data is Welvoro.CoolSim.Comms.Sensor)
                m_sensor = data as Welvoro.CoolSim.Comms.Sensor;
            if (m_sensor == null)
                throw new Exception("Invalid Input Data");
            populateData();
        }

        private void populateData()
        {
            // The start corner per axis is centre minus half the size, both read as metres: a
            // translation X of 2.0 with size X 0.4 gives 1.8.
            Double startX = m_sensor.Transform.Translation.X.Value - m_sensor.Size.X.Value * 0.5;
            Double startY = m_sensor.Transform.Translation.Y.Value - m_sensor.Size.Y.Value * 0.5;
            Double startZ = m_sensor.Transform.Translation.Z.Value - m_sensor.Size.Z.Value * 0.5;
            // The preferred unit string drives the stored enum, the range and the shown values; a
            // string outside the six known ones maps the enum to metres but is still passed as-is
            // to the conversions.
            String length = CoolSimApplication.GetPreferredUnitsForQuantity(PHYSICALQUANTITIES.Length, Context);
            m_lengthUnit = getLengthUnitEnum(length);
            CBTriple<Double> range = getRange(length);
            // Each corner coordinate goes from metres into the preferred unit, so 1.8 m becomes
            // 180 when the unit is cm.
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

        private void updateStartValues(Dictionary<string,object> data)
        {
            if (data.ContainsKey("StartPosition") && data["StartPosition"] is TripletComm)
            {
                // The typed values are converted from the dialog unit into the length base units
                // reported by UnitsManager and then passed to the sensor as its new position.
                String pUnits = UnitsManager.Instance.GetQuantityBaseUnits(PHYSICALQUANTITIES.Length);
                String cUnit = getLengthUnitString(m_lengthUnit);
                TripletComm dCs = (data["StartPosition"] as TripletComm);
                // A fresh triplet is filled so the view's own StartPosition object stays in its
                // display unit.
                TripletComm dBs = new TripletComm();
                dBs.X.Value = GetDisplayStringForUnits(dCs.X.Value,PHYSICALQUANTITIES.Length, cUnit, pUnits);
                dBs.Y.Value = GetDisplayStringForUnits(dCs.Y.Value, PHYSICALQUANTITIES.Length, cUnit, pUnits);
                dBs.Z.Value = GetDisplayStringForUnits(dCs.Z.Value, PHYSICALQUANTITIES.Length, cUnit, pUnits);
                m_sensor.UpdateSensorPosition(dBs, Context);
            }
        }

        /// <summary>
        /// A missing or non-string Unit entry leaves both unit fields and the cached position
        /// untouched.
        /// </summary>
        private void updateUnit(Dictionary<String, Object> data)
        {
            if (data.ContainsKey("Unit") && data["Unit"] is String)
            {
                String unitChanged = data["Unit"] as String;
                // The old unit must be saved before m_lengthUnit changes, because the rescale
                // converts from m_lastLengthUnit to m_lengthUnit.
                m_lastLengthUnit = m_lengthUnit;
                m_lengthUnit = getLengthUnitEnum(unitChanged);
                updateValuesWithRespectToUnit();
            }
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

        private void updateValuesWithRespectToUnit()
        {
            // The range is recomputed from the room size in the new unit, while the start position
            // is converted from the previous unit.
            CBTriple<Double> range = getRange(getLengthUnitString(m_lengthUnit));
            // Each coordinate is rounded to four places before conversion, so 1.23456 m becomes
            // 1.2346 m and then 123.46 cm; every switch rounds again in the old unit.
            m_startPosition.X.Value = GetDisplayStringForUnits( Math.Round( Convert.ToDouble(m_startPosition.X.Value), 4 ),PHYSICALQUANTITIES.Length, getLengthUnitString(m_lastLengthUnit), getLengthUnitString(m_lengthUnit));
            m_startPosition.Y.Value = GetDisplayStringForUnits(Math.Round(Convert.ToDouble(m_startPosition.Y.Value), 4), PHYSICALQUANTITIES.Length, getLengthUnitString(m_lastLengthUnit), getLengthUnitString(m_lengthUnit));
            m_startPosition.Z.Value = GetDisplayStringForUnits(Math.Round(Convert.ToDouble(m_startPosition.Z.Value), 4), PHYSICALQUANTITIES.Length, getLengthUnitString(m_lastLengthUnit), getLengthUnitString(m_lengthUnit));
            var data = new Dictionary<String, Object>()
            {
                { "StartPosition", m_startPosition },
                { "RangeValue", range }
            };
            // Only StartPosition and RangeValue are sent; the name and unit are not part of this
            // payload.
            var args = this.CreateCommandEventArgs("ReloadData", data);
            this.FireModelPropertyChanged(this, args);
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
        /// Reverses populateData: the typed corner goes from the dialog unit into metres and half
        /// the size is added back, so 1.8 m with size 0.4 restores a centre of 2.0. A payload
        /// without a TripletComm StartPosition changes nothing.
        /// </summary>
        private void applyData(Dictionary<string, object> data)
        {
            if (data.ContainsKey("StartPosition") && data["StartPosition"] is TripletComm)
            {
                TripletComm dataBefore = data["StartPosition"] as TripletComm;
                Double preStartX = GetDisplayStringForUnits(dataBefore.X.Value, PHYSICALQUANTITIES.Length, getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));
                Double preStartY = GetDisplayStringForUnits(dataBefore.Y.Value, PHYSICALQUANTITIES.Length, getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));
                Double preStartZ = GetDisplayStringForUnits(dataBefore.Z.Value, PHYSICALQUANTITIES.Length, getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));
                Double startX = preStartX + (m_sensor.Size.X.Value *0.5);
                Double startY = preStartY + (m_sensor.Size.Y.Value * 0.5);
                Double startZ = preStartZ + (m_sensor.Size.Z.Value * 0.5);
                m_sensor.Transform.Translation.X.Value = startX;
                m_sensor.Transform.Translation.Y.Value = startY;
                m_sensor.Transform.Translation.Z.Value = startZ;
                // RefreshObject runs once after all three axes are written, so it sees the
                // complete new centre.
                m_sensor.RefreshObject(Context);
            }
        }

        /// <summary>
        /// Room size per axis, converted from metres into the given unit, with First, Second and
        /// Third carrying X, Y and Z. The room is read from the current root document on every
        /// call.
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

        private void updateName(Dictionary<string, object> data)
        {
            if (data.ContainsKey("SensorName") && data["SensorName"] is String)
            {
                String  sensorName = (String)data["SensorName"];
                // Only the exact empty string is rejected; a name made of spaces is stored.
                if (sensorName == "")
                {
                    var args_ = this.CreateCommandEventArgs("InValid", new Dictionary<String, Object>());
                    this.FireModelPropertyChanged(this, args_);
                }
                else
                { 
                    m_sensor.Name = sensorName; 
                }
            }
            // Refresh fires on every call, including rejected or missing names.
            var args = this.CreateCommandEventArgs("Refresh", new Dictionary<String, Object>());
            this.FireModelPropertyChanged(this, args);
        }

        #endregion

        #region Enum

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
