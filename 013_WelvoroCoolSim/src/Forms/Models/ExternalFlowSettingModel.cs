/*
 * Backs the external-flow settings dialog for the document's room. Load runs populateData, which
 * reads the room's pressure, temperature, velocity and flow angles. These are stored in base units
 * (Pa, K, m/s). They are converted to the application's preferred units and sent as
 * "UpdateAndShowDialog". HandleCommandEvent then routes view commands. Unit-change commands
 * convert the held display value from the old unit to the new one and answer with a "Reload…"
 * event. Value commands convert the entered number back to base units and write it to the room.
 * The m_*Val fields and the current and last unit enums are shared state that every handler reads
 * and updates in place.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.ViewSpecs;
using System.Windows.Forms;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Controllers;

namespace Welvoro.CoolSim.Forms.Models
{
    public class ExternalFlowSettingModel : ModelBase
    {
        #region Private Class

        /// <summary>
        /// Subclass used only to reach the inherited fireEndLongOperationEvent, so the model can
        /// end a pending wait cursor.
        /// </summary>
        private class UseWaitingCursor : StandardFormViewSpec
        {
            public void StopWaiting(ICommContext context)
            {
                fireEndLongOperationEvent(context);
            }
        }

        #endregion

        #region Private enumerations
        private enum TemperatureUnit
        {
            K,
            R,
            F,
            C
        }

        private enum VelocityUnit
        {
            FT_MIN,
            M_S,
            FT_S,
            MPH,
            KPH
        }

        private enum PressureUnit
        {
            PA,
            MMHG,
            INH2O,
            LBF_IN2,
            LBF_FT2
        }
        #endregion

        #region Constructor
        /// <summary>
        /// The wait cursor is ended before the room lookup. The root document must be a CoolSimDoc,
        /// or the cast throws and the model is not created.
        /// </summary>
        public ExternalFlowSettingModel(ICommContext context)
            : base(context)
        {
            UseWaitingCursor stopWaiting = new UseWaitingCursor();
            stopWaiting.StopWaiting(context);
            room = ((CoolSimDoc)context.CurrentRootDocument).GetRoom();
        }
        #endregion

        #region ModelBase Overrides

        /// <summary>
        /// Unknown command names fall through and do nothing. Every exception from the handlers is
        /// swallowed here, so a failed update leaves the room and the view unchanged without
        /// notice.
        /// </summary>
        public override void HandleCommandEvent(
                           IView sender,
                           CommandEventArgs args)
        {
            try
            {
                switch (args.CommandName)
                {
                    case "UpdateAirTempUnit":
                        {
                            updateAirTemperatureUnit(args.Data);
                            break;
                        }
                    case "UpdateVelocityUnit":
                        {
                            updateVelocityUnit(args.Data);
                            break;
                        }
                    case "UpdatePressureUnit":
                        {
                            updatePressureUnit(args.Data);
                            break;
                        }
                    case "UpdateVelocity":
                        {
                            updateVelocity(args.Data);
                            break;
                        }
                    case "UpdateTemperature":
                        {
                            updateTemperature(args.Data);
                            break;
                        }
                    case "UpdatePressure":
                        {
                            updatePressure(args.Data);
                            break;
                        }
                    case "UpdateFlowDirection":
                        {
                            UpdateFlowDirection(args.Data);
                            break;
                        }
                    case "UpdateExternalFlowStatus":
                        {
                            updateExternalFlowStatus(args.Data);
                            break;
                        }
                }

            }
            catch
            {
            }
        }

        /// <summary>
        /// Data is populated only when "ExternalFlowUtils" is present. Without it no dialog event
        /// is fired.
        /// </summary>
        public override void Load()
        {
            object extFlow = this.Context.GetDataItem("ExternalFlowUtils");
            if (extFlow != null)
            {
                temp = extFlow as ExternalFlowUtils;
                populateData();
            }
        }
        #endregion

        #region Fields 
        ExternalFlowUtils temp;
        /// <summary>
        /// The three value fields hold numbers in the currently displayed unit, not base units.
        /// </summary>
        double m_pressureVal;
        double m_airTempVal;
        double m_velocityVal;
        double m_flowDirection;
        double m_northOffsetDirection;
        TemperatureUnit m_tunit;
        /// <summary>
        /// The m_last* fields hold the unit that was active before the latest unit change, and they
        /// are used as the source unit of the conversion.
        /// </summary>
        TemperatureUnit m_lastTUnit;
        PressureUnit m_punit;
        PressureUnit m_lastPUnit;
        /// <summary>
        /// Velocity starts at m/s, so conversions have a defined source unit even before
        /// populateData runs.
        /// </summary>
        VelocityUnit m_vunit = VelocityUnit.M_S;
        VelocityUnit m_lastVUnit = VelocityUnit.M_S;
        Room room;
        #endregion

        #region private methods
        /// <summary>
        /// Unit strings the enum getters do not recognise fall back to K, m/s and Pa. Room values
        /// are converted from those base units to the preferred unit strings. For example, a stored
        /// 293.15 K with preferred "C" would be sent as 20. The flow and north-offset angles are
        /// sent unconverted.
        /// </summary>
        private void populateData()
        {
            this.m_tunit = TemperatureUnit.K;
            string currentTunit = CoolSimApplication.GetPreferredUnitsForQuantity("Temperature", Context);
            this.m_tunit = getTemperatureUnitEnum(currentTunit);

            this.m_vunit = VelocityUnit.M_S;
            string currentVunit = CoolSimApplication.GetPreferredUnitsForQuantity("Velocity", Context);
            this.m_vunit = getVelocityUnitEnum(currentVunit);

            this.m_punit = PressureUnit.PA;
            string currentPunit = CoolSimApplication.GetPreferredUnitsForQuantity("Pressure", Context);
            this.m_punit = getPressureUnitEnum(currentPunit);

            double currentPVal = room.Pressure.Value;
            double currentTVal = room.Temperature.Value;
            double currentVVal = room.Velocity.Value;
            this.m_flowDirection = room.AirFlowDirection.Value;
            this.m_northOffsetDirection = room.NorthDirectionOffset.Value;


            this.m_pressureVal = GetDisplayStringForUnits(currentPVal, "Pressure", getPressureUnitString(PressureUnit.PA), currentPunit);
            this.m_velocityVal = GetDisplayStringForUnits(currentVVal, "Velocity", getVelocityUnitString(VelocityUnit.M_S), currentVunit);
            this.m_airTempVal = GetDisplayStringForUnits(currentTVal, "Temperature", getTemperatureUnitString(TemperatureUnit.K), currentTunit);
            Dictionary<string, object> data = new Dictionary<string, object> { { "PressureData", m_pressureVal }, { "NorthOffsetDirection", m_northOffsetDirection }, { "FlowDirection", m_flowDirection }, { "AirTempData", m_airTempVal }, { "VelocityData", m_velocityVal }, { "PressureUnit", getPressureUnitString(m_punit) }, { "AirTempUnit", getTemperatureUnitString(m_tunit) }, { "VelocityUnit", getVelocityUnitString(m_vunit) } };
            CommandEventArgs args = CreateCommandEventArgs("UpdateAndShowDialog", data);
            FireModelPropertyChanged(this, args);
        }

        private void updateExternalFlowStatus(Dictionary<string, object> data)
        {
        }

        /// <summary>
        /// Maps the unit text to the enum. Any unknown or null string becomes K.
        /// </summary>
        private TemperatureUnit getTemperatureUnitEnum(string unitString)
        {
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
        /// Unknown or null strings become M_S.
        /// </summary>
        private VelocityUnit getVelocityUnitEnum(string unitString)
        {
            VelocityUnit unit;
            switch (unitString)
            {
                case "ft/min":
                    unit = VelocityUnit.FT_MIN;
                    break;
                case "m/s":
                    unit = VelocityUnit.M_S;
                    break;
                case "ft/s":
                    unit = VelocityUnit.FT_S;
                    break;
                case "mph":
                    unit = VelocityUnit.MPH;
                    break;
                case "kph":
                    unit = VelocityUnit.KPH;
                    break;
                default:
                    unit = VelocityUnit.M_S;
                    break;
            }
            return unit;
        }

        /// <summary>
        /// The match is case-sensitive and needs the exact space in "in H2O". Anything else becomes
        /// PA.
        /// </summary>
        private PressureUnit getPressureUnitEnum(string unitString)
        {
            PressureUnit unit;
            switch (unitString)
            {
                case "Pa":
                    unit = PressureUnit.PA;
                    break;
                case "mmHg":
                    unit = PressureUnit.MMHG;
                    break;
                case "in H2O":
                    unit = PressureUnit.INH2O;
                    break;
                case "lbf/in2":
                    unit = PressureUnit.LBF_IN2;
                    break;
                case "lbf/ft2":
                    unit = PressureUnit.LBF_FT2;
                    break;
                default:
                    unit = PressureUnit.PA;
                    break;
            }
            return unit;
        }

        /// <summary>
        /// The inverse of getPressureUnitEnum. Only a value outside the enum reaches the default
        /// branch, which returns an empty string.
        /// </summary>
        private string getPressureUnitString(PressureUnit unit)
        {
            String unitString;
            switch (unit)
            {
                case PressureUnit.PA:
                    unitString = "Pa";
                    break;
                case PressureUnit.MMHG:
                    unitString = "mmHg";
                    break;
                case PressureUnit.INH2O:
                    unitString = "in H2O";
                    break;
                case PressureUnit.LBF_IN2:
                    unitString = "lbf/in2";
                    break;
                case PressureUnit.LBF_FT2:
                    unitString = "lbf/ft2";
                    break;
                default:
                    unitString = "";
                    break;
            }
            return unitString;
        }

        private string getVelocityUnitString(VelocityUnit unit)
        {
            String unitString;
            switch (unit)
            {
                case VelocityUnit.FT_MIN:
                    unitString = "ft/min";
                    break;
                case VelocityUnit.M_S:
                    unitString = "m/s";
                    break;
                case VelocityUnit.FT_S:
                    unitString = "ft/s";
                    break;
                case VelocityUnit.MPH:
                    unitString = "mph";
                    break;
                case VelocityUnit.KPH:
                    unitString = "kph";
                    break;
                default:
                    unitString = "";
                    break;
            }
            return unitString;
        }

        private string getTemperatureUnitString(TemperatureUnit unit)
        {
            String unitString;
            switch (unit)
            {
                case TemperatureUnit.K:
                    unitString = "K";
                    break;
                case TemperatureUnit.R:
                    unitString = "R";
                    break;
                case TemperatureUnit.F:
                    unitString = "F";
                    break;
                case TemperatureUnit.C:
                    unitString = "C";
                    break;
                default:
                    unitString = "";
                    break;
            }
            return unitString;
        }

        /// <summary>
        /// Choosing the unit already shown returns early, and no reload event fires. mph and kph
        /// are handled by fixed factors through m/s rather than by the helper. For example, 10 m/s
        /// to mph is 10 × 2.237 = 22.37, and 100 kph to mph is 100 × 0.621 = 62.1. Results are
        /// rounded to three decimals in those branches.
        /// </summary>
        private void updateVelocityUnit(Dictionary<string, object> data)
        {
            if (!data.ContainsKey("VelocityUnit") || (!(data["VelocityUnit"] is string)))
                return;
            try
            {
                string strVUnit = Convert.ToString(data["VelocityUnit"]);
                m_lastVUnit = m_vunit;
                if (strVUnit == getVelocityUnitString(m_lastVUnit))
                    return;
                m_vunit = getVelocityUnitEnum(strVUnit);

                // The unit is switched to m/s temporarily so the helper converts the old value to
                // m/s. The factor is applied afterwards, and m_vunit is then set back to mph.
                if (strVUnit == "mph" && m_lastVUnit != getVelocityUnitEnum("kph"))
                {
                    m_vunit = getVelocityUnitEnum("m/s");
                    m_velocityVal = GetDisplayStringForUnits(Math.Round(Convert.ToDouble(m_velocityVal), 4), "Velocity", getVelocityUnitString(m_lastVUnit), getVelocityUnitString(m_vunit));
                    m_velocityVal = Math.Round(m_velocityVal * 2.237, 3);
                    m_vunit = getVelocityUnitEnum(strVUnit);
                }
                else if (strVUnit == "kph" && m_lastVUnit != getVelocityUnitEnum("mph"))
                {
                    m_vunit = getVelocityUnitEnum("m/s");
                    m_velocityVal = GetDisplayStringForUnits(Math.Round(Convert.ToDouble(m_velocityVal), 4), "Velocity", getVelocityUnitString(m_lastVUnit), getVelocityUnitString(m_vunit));
                    m_velocityVal = Math.Round(m_velocityVal * 3.6, 3);
                    m_vunit = getVelocityUnitEnum(strVUnit);
                }
                else if (m_lastVUnit == getVelocityUnitEnum("mph") && strVUnit != "kph")
                {
                    m_velocityVal = 0.447 * m_velocityVal;
                    m_lastVUnit = getVelocityUnitEnum("m/s");
                    m_velocityVal = GetDisplayStringForUnits(Math.Round(Convert.ToDouble(m_velocityVal), 4), "Velocity", getVelocityUnitString(m_lastVUnit), getVelocityUnitString(m_vunit));
                    m_lastVUnit = getVelocityUnitEnum("mph");
                }
                else if (m_lastVUnit == getVelocityUnitEnum("kph") && strVUnit != "mph")
                {
                    m_velocityVal = 0.278 * m_velocityVal;
                    m_lastVUnit = getVelocityUnitEnum("m/s");
                    m_velocityVal = GetDisplayStringForUnits(Math.Round(Convert.ToDouble(m_velocityVal), 4), "Velocity", getVelocityUnitString(m_lastVUnit), getVelocityUnitString(m_vunit));
                    m_lastVUnit = getVelocityUnitEnum("mph");
                }
                else if (m_lastVUnit == getVelocityUnitEnum("kph") && m_vunit == getVelocityUnitEnum("mph"))
                {
                    m_velocityVal = Math.Round(m_velocityVal * 0.621, 3);
                }
                else if (m_lastVUnit == getVelocityUnitEnum("mph") && m_vunit == getVelocityUnitEnum("kph"))
                {
                    m_velocityVal = Math.Round(m_velocityVal * 1.6093, 3);
                }
                else
                {
                    m_velocityVal = GetDisplayStringForUnits(Math.Round(Convert.ToDouble(m_velocityVal), 4), "Velocity", getVelocityUnitString(m_lastVUnit), getVelocityUnitString(m_vunit));
                }

                // Dictionary.Add throws if the view's dictionary already has these keys. The empty
                // catch then swallows it, and no reload event is sent.
                data.Add("ReloadedVelocityUnit", getVelocityUnitString(m_vunit));
                data.Add("ReloadedVelocityValue", m_velocityVal);
                CommandEventArgs args = CreateCommandEventArgs("ReloadVelocityUnit", data);
                FireModelPropertyChanged(this, args);
            }
            catch { }
        }

        /// <summary>
        /// Unlike velocity, there is no same-unit shortcut. The current value is always passed
        /// through the helper from the last unit to the new one, rounded to four decimals first.
        /// For example, 20 C to K gives 293.15.
        /// </summary>
        private void updateAirTemperatureUnit(Dictionary<string, object> data)
        {
            if (!data.ContainsKey("AirTempUnit") || (!(data["AirTempUnit"] is string)))
                return;
            try
            {
                string strTUnit = Convert.ToString(data["AirTempUnit"]);
                m_lastTUnit = m_tunit;
                m_tunit = getTemperatureUnitEnum(strTUnit);
                m_airTempVal = GetDisplayStringForUnits(Math.Round(Convert.ToDouble(m_airTempVal), 4), "Temperature", getTemperatureUnitString(m_lastTUnit), getTemperatureUnitString(m_tunit));
                data.Add("ReloadedAirTempeUnit", getTemperatureUnitString(m_tunit));
                data.Add("ReloadedAirTempValue", m_airTempVal);
                CommandEventArgs args = CreateCommandEventArgs("ReloadAirTempUnit", data);
                FireModelPropertyChanged(this, args);
            }
            catch { }
        }

        /// <summary>
        /// Follows the same path as the temperature handler: convert from the last pressure unit to
        /// the new one, then send "ReloadPressureUnit" with the new unit and value.
        /// </summary>
        private void updatePressureUnit(Dictionary<string, object> data)
        {
            if (!data.ContainsKey("PressureUnit") || (!(data["PressureUnit"] is string)))
                return;
            try
            {
                string strPUnit = Convert.ToString(data["PressureUnit"]);
                m_lastPUnit = m_punit;
                m_punit = getPressureUnitEnum(strPUnit);
                m_pressureVal = GetDisplayStringForUnits(Math.Round(Convert.ToDouble(m_pressureVal), 4), "Pressure", getPressureUnitString(m_lastPUnit), getPressureUnitString(m_punit));
                data.Add("ReloadedPressureUnit", getPressureUnitString(m_punit));
                data.Add("ReloadedPressureValue", m_pressureVal);
                CommandEventArgs args = CreateCommandEventArgs("ReloadPressureUnit", data);
                FireModelPropertyChanged(this, args);
            }
            catch { }
        }

        /// <summary>
        /// The room stores m/s, while m_velocityVal keeps the number as typed. For example, 20 mph
        /// is stored as 20 × 0.447 = 8.94. A kph entry uses 0.277 here, while the unit-change path
        /// uses 0.278. Values that are not doubles are ignored.
        /// </summary>
        private void updateVelocity(Dictionary<string, object> data)
        {
            try
            {
                if (data.ContainsKey("VelocityValue") && (data["VelocityValue"] is double))
                {
                    double updatedValue = (double)data["VelocityValue"];
                    double updatedValueInBaseUnits = 0;
                    if (m_vunit == getVelocityUnitEnum("mph"))
                        updatedValueInBaseUnits = updatedValue * 0.447;
                    else if (m_vunit == getVelocityUnitEnum("kph"))
                        updatedValueInBaseUnits = updatedValue * 0.277;
                    else
                        updatedValueInBaseUnits = GetDisplayStringForUnits(updatedValue, "Velocity", getVelocityUnitString(m_vunit), getVelocityUnitString(VelocityUnit.M_S));
                    room.Velocity.Value = updatedValueInBaseUnits;
                    m_velocityVal = updatedValue;
                }
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Converts the typed value from the current temperature unit to K for the room. The typed
        /// value is kept for display.
        /// </summary>
        private void updateTemperature(Dictionary<string, object> data)
        {
            try
            {
                if (data.ContainsKey("TemperatureValue") && (data["TemperatureValue"] is double))
                {
                    double updatedValue = (double)data["TemperatureValue"];
                    double updatedValueInBaseUnits = GetDisplayStringForUnits(updatedValue, "Temperature", getTemperatureUnitString(m_tunit), getTemperatureUnitString(TemperatureUnit.K));
                    room.Temperature.Value = updatedValueInBaseUnits;
                    m_airTempVal = updatedValue;
                }
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Converts the typed value from the current pressure unit to Pa for the room, and keeps
        /// the typed value for later unit changes.
        /// </summary>
        private void updatePressure(Dictionary<string, object> data)
        {
            try
            {
                if (data.ContainsKey("PressureValue") && (data["PressureValue"] is double))
                {
                    double updatedValue = (double)data["PressureValue"];
                    double updatedValueInBaseUnits = GetDisplayStringForUnits(updatedValue, "Pressure", getPressureUnitString(m_punit), getPressureUnitString(PressureUnit.PA));
                    room.Pressure.Value = updatedValueInBaseUnits;
                    m_pressureVal = updatedValue;
                }
            }
            catch (Exception) { }
        }

        /// <summary>
        /// The incoming angle is negated before storing, so 90 becomes -90. The north offset is
        /// read without a type check. If it is missing, the exception is thrown before any room
        /// value is written, because both reads come first.
        /// </summary>
        private void UpdateFlowDirection(Dictionary<string, object> data)
        {
            try
            {
                if (data.ContainsKey("AirFlowdirectionValue") && (data["AirFlowdirectionValue"] is double))
                {
                    double flowDirection = 0 - (double)data["AirFlowdirectionValue"];

                    double northOffset = (double)data["NorthOffsetDirectionValue"];
                    room.AirFlowDirection.Value = flowDirection;
                    room.NorthDirectionOffset.Value = northOffset;
                    // Marks the direction as explicitly set, then refreshes the room's
                    // external-flow object so it reflects the new angles.
                    room.SetAirFlowDirection.Value = true;
                    room.ExternalFLow.RefreshObject(this.Context);
                }
            }
            catch (Exception) { }
        }

      
        #endregion
    }
}
