/*
 * Backs a chiller editing dialog. Load takes the selected Chiller from the context, converts its
 * stored values into the user's preferred units and sends them to the view. After that,
 * HandleCommandEvent routes named view commands to private handlers. The chiller, condenser and
 * reset type choices and the unit choices live in fields and are only echoed back to the view; the
 * chiller object is changed only by updateName and updateData. Temperatures are stored on the
 * chiller in K and capacity in W, while the fields hold display-unit values that updateData
 * converts back. Load must run before any command, because the handlers use the chiller it stores.
 */
namespace Welvoro.CoolSim.Forms.Models
{
    using System;
    using System.Collections.Generic;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Extensions;
    using Welvoro.CoolSim.Comms;
    using Welvoro.CoolSim.Forms.Controllers;

    /// <summary>
    /// Model half of the editor: the view sends commands in through HandleCommandEvent, and every
    /// reply goes back as a named command through FireModelPropertyChanged.
    /// </summary>
    public class ChillerEditorModel : ModelBase
    {
        /// <summary>
        /// One display unit is shared by all three temperature fields, so changing the unit of any
        /// one of them also changes the unit that updateData assumes for the other two.
        /// </summary>
        TemperatureUnit m_tunit;
        /// <summary>
        /// Holds the unit in force just before a unit-change handler runs, so that the handler can
        /// convert the old value from it into the new unit.
        /// </summary>
        TemperatureUnit m_lastTUnit;
        /// <summary>
        /// Set only by Load; the handlers that read or write the chiller expect it to be non-null.
        /// </summary>
        Chiller m_chiller;

        bool m_chillerOnOff = true;

        /// <summary>
        /// These four values are in the current display units (m_tunit or m_ccunit), not in the K
        /// and W units stored on the chiller.
        /// </summary>
        double m_waterTempVal = 0.0;
        double m_condensorWaterSupplyTempVal = 0.0;
        double m_chillerWaterDeltaTVal = 0.0;
        double m_ratedcapacityVal = 0.0;

        /// <summary>
        /// These three types are edited here and written to m_chiller only when updateData
        /// succeeds.
        /// </summary>
        ChillerType m_chillerType;
        CondensorType m_condensorType;
        ChillerWaterResetType m_chillerWaterResetType;

        /// <summary>
        /// The initializers are overwritten by populateData, which sets both capacity units from
        /// the preferred unit string.
        /// </summary>
        CoolingCapacityUnit m_ccunit = CoolingCapacityUnit.KW;
        CoolingCapacityUnit m_lastCCUnit = CoolingCapacityUnit.KW;

        /// <summary>
        /// Maps one-to-one to the unit strings "K", "R", "F" and "C" through getTemperatureUnitEnum
        /// and getTemperatureUnitString.
        /// </summary>
        private enum TemperatureUnit
        {
            K,  
            R,  
            F,  
            C   
        }

        /// <summary>
        /// Each member pairs with a unit string such as "erg/s" or "Btu/h"; the strings, not the
        /// member names, are what the unit converter and the view exchange.
        /// </summary>
        private enum CoolingCapacityUnit
        {
            W,
            ERG_S,
            FT_LBF_S,
            BTU_H,
            HP,
            TON,
            KW
        }


        public ChillerEditorModel(ICommContext context)
            : base(context)
        {
        }

        /// <summary>
        /// Unknown command names fall through and do nothing. Any exception that a handler lets
        /// escape, including the rewrapped one from updateData and a NullReferenceException if Load
        /// has not run, is passed to the application's "Messages" library instead of reaching the
        /// view.
        /// </summary>
        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            try
            {
                switch (args.CommandName)
                {
                    case "UpdateName":
                        this.updateName(args.Data);
                        break;

                    case "UpdateChillerType":
                        this.updateChillerType(args.Data);
                        break;

                    case "UpdateCondensorType":
                        this.updateCondensorType(args.Data);
                        break;

                    case "UpdateChillerWaterResetType":
                        this.updateChillerWaterResetType(args.Data);
                        break;

                    case "UpdateWaterTempUnit":
                        this.updateWaterTempUnit(args.Data);
                        break;

                    case "UpdateCondensorWaterSupplyTempUnit":
                        this.updateCondensorWaterSupplyTempUnit(args.Data);
                        break;

                    case "UpdateChillerWaterDeltaTUnit":
                        this.updateChillerWaterDeltaTUnit(args.Data);
                        break;

                    case "UpdateRatedCapacityUnit":
                        this.updateRatedCapacityUnit(args.Data);
                        break;

                    case "UpdateData":
                        this.updateData(args.Data);
                        break;

                    case "RestoreData":
                        this.restoreData(args.Data);
                        break;

                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                ((MessageLibrary)this.CoolSimApplication["Messages"]).AddException(ex, this.Context);
            }
        }

        /// <summary>
        /// Takes the chiller to edit from the context item "SelectedChiller" and then pushes its
        /// data to the view.
        /// </summary>
        public override void Load()
        {
            object selectedChiller = this.Context.GetDataItem("SelectedChiller");
            // The type test means an item of any other type is not stored, so the throw below
            // fires unless a chiller has already been stored.
            if (selectedChiller is Chiller)
            {
                m_chiller = selectedChiller as Chiller;
            }

            if (m_chiller == null)
            {
                throw new Exception("Invalid Input Data");
            }

            this.populateData();
        }

        /// <summary>
        /// Converts the chiller's stored values into the preferred display units and sends
        /// everything to the view in one "UpdateAndShowDialog" command.
        /// </summary>
        private void populateData()
        {
            m_waterTempVal = 0.0;
            m_condensorWaterSupplyTempVal = 0.0;
            m_chillerWaterDeltaTVal = 0.0;
            m_ratedcapacityVal = 0.0;

            m_tunit = TemperatureUnit.K;
            // An unrecognized preferred-unit string maps to K here, but the raw string is still
            // passed as the target unit to the conversions below.
            string unit = this.CoolSimApplication.GetPreferredUnitsForQuantity("Temperature", this.Context);
            m_tunit = this.getTemperatureUnitEnum(unit);

            m_chillerType = m_chiller.ChillersType;
            m_condensorType = m_chiller.CondensorsType;
            m_chillerWaterResetType = m_chiller.ChillersWaterResetType;

            // getCoolingCapacityUnitEnum maps "kW" and any unrecognized string to KW, so W is kept
            // only when the preference is exactly "W".
            m_ccunit = CoolingCapacityUnit.W;
            string unitCC = this.CoolSimApplication.GetPreferredUnitsForQuantity("CoolingCapacity", this.Context);
            m_ccunit = this.getCoolingCapacityUnitEnum(unitCC);

            // Stored values are in K for temperatures and W for capacity. Each one is converted
            // from that base unit into the preferred unit, so the fields start out in the same
            // units as m_tunit and m_ccunit.
            this.m_waterTempVal = GetDisplayStringForUnits(this.m_chiller.WaterTemperature.Value, "Temperature"
                                                                , this.getTemperatureUnitString(TemperatureUnit.K), unit);
            this.m_condensorWaterSupplyTempVal = GetDisplayStringForUnits(this.m_chiller.CondensorWaterSupplyTemperature.Value, "Temperature"
                                                                , this.getTemperatureUnitString(TemperatureUnit.K), unit);
            // The delta-T value is converted under the quantity name "RelativeTemperature", which
            // is separate from the one used for the two absolute temperatures.
            this.m_chillerWaterDeltaTVal = GetDisplayStringForUnits(this.m_chiller.ChillerWaterDeltaT.Value, "RelativeTemperature"
                                                                , this.getTemperatureUnitString(TemperatureUnit.K), unit);
            this.m_ratedcapacityVal = GetDisplayStringForUnits(this.m_chiller.RatedCapacity.Value, "CoolingCapacity"
                                                                , this.getCoolingCapacityUnitString(CoolingCapacityUnit.W), unitCC);

            // The condenser type string is computed after m_chillerType is set, because
            // getCondensorTypeString reads that field and shows "Water Cooled" for a centrifugal
            // chiller.
            Dictionary<string, object> data = new Dictionary<string, object>()
            {
                { "ChillerName", m_chiller.Name },
                { "WaterTemperatureData", this.m_waterTempVal },
                { "CondensorWaterSupplyTempData", this.m_condensorWaterSupplyTempVal },
                { "ChillerWaterDeltaTData", this.m_chillerWaterDeltaTVal },
                { "RatedCapacityData", this.m_ratedcapacityVal },
                { "ChillerType", this.getChillerTypeString(m_chillerType) },
                { "CondensorType", this.getCondensorTypeString(m_condensorType) },
                { "ChillerWaterResetType", this.getChillerWaterResetTypeString(m_chillerWaterResetType) },
                { "TemperatureUnits", this.getTemperatureUnitString(m_tunit) },
                { "CoolingCapacityUnits", this.getCoolingCapacityUnitString(m_ccunit) },
                { "ChillerOnModeData", m_chiller.ChillerOn }
            };
            // Only now that every value is ready does the view get the single command that both
            // fills the dialog and shows it.
            var cea = this.CreateCommandEventArgs("UpdateAndShowDialog", data);
            FireModelPropertyChanged(this, cea);
        }

        /// <summary>
        /// Renames the chiller, or tells the view the name is invalid when it is empty. A "Refresh"
        /// command follows in every case, even when the key is missing or is not a string.
        /// </summary>
        private void updateName(Dictionary<string, object> data)
        {
            if (data.ContainsKey("ChillerName") && data["ChillerName"] is string)
            {
                string name = (string)data["ChillerName"];
                // Only an exactly empty string is rejected; a name made only of spaces passes on
                // to paraAllignedName.
                if (name == "")
                {
                    var cea = this.CreateCommandEventArgs("Invalid", new Dictionary<string, object>());
                    FireModelPropertyChanged(this, cea);
                }
                else
                {
                    // The new name goes onto the chiller at once and the document is marked
                    // changed, unlike the type and value edits, which wait for updateData.
                    m_chiller.Name = paraAllignedName(name);
                    this.Context.CurrentRootDocument.DocumentHasChanged(this.Context);
                }
            }

            var refreshArgs = this.CreateCommandEventArgs("Refresh", new Dictionary<string, object>());
            FireModelPropertyChanged(this, refreshArgs);
        }

        /// <summary>
        /// Updates only the pending chiller type and the choices the view offers; the chiller
        /// itself changes only in updateData.
        /// </summary>
        private void updateChillerType(Dictionary<string, object> data)
        {
            if (data.ContainsKey("ChillerType") && data["ChillerType"] is string)
            {
                string chillertype = Convert.ToString(data["ChillerType"]);

                // An unrecognized type string becomes Reciprocating.
                m_chillerType = this.getChillerTypeEnum(chillertype);

                // A centrifugal chiller is offered only "Water Cooled"; every other type gets both
                // condenser choices.
                string[] condtypes = null;
                if (m_chillerType == ChillerType.Centrifugal)
                    condtypes = new string[] { "Water Cooled" };
                else
                    condtypes = new string[] { "Air Cooled", "Water Cooled" };

                // A fresh dictionary replaces the incoming data, so the reply holds only
                // "ReloadedChillerType" and none of the view's original keys.
                data = new Dictionary<string, object>()
                {
                    {"ReloadedChillerType", this.getChillerTypeString(m_chillerType) }
                };

                var condensors = new Dictionary<string, object>()
                {
                    {"Condensors", condtypes }
                };

                //CONDENSOR TYPES WITH CHECK TYPES
                var condensorArgs = this.CreateCommandEventArgs("ManageCondensorsType", condensors);
                FireModelPropertyChanged(this, condensorArgs);

                var cea = this.CreateCommandEventArgs("ReloadChillerType", data);
                FireModelPropertyChanged(this, cea);
            }
        }

        /// <summary>
        /// Matching is exact and case-sensitive. For example, "screw" is not "Screw" and so returns
        /// Reciprocating, the same as any other unknown string.
        /// </summary>
        private ChillerType getChillerTypeEnum(string chillerType)
        {
            switch (chillerType)
            {
                case "Reciprocating":
                    return ChillerType.Reciprocating;
                case "Screw":
                    return ChillerType.Screw;
                case "Scroll":
                    return ChillerType.Scroll;
                case "Centrifugal":
                    return ChillerType.Centrifugal;
                default:                    
                    return ChillerType.Reciprocating;
            }
        }

        /// <summary>
        /// Returns an empty string for a value outside the four named types.
        /// </summary>
        private string getChillerTypeString(ChillerType chillerType)
        {
            switch (chillerType)
            {
                case ChillerType.Reciprocating:
                    return "Reciprocating";
                case ChillerType.Screw:
                    return "Screw";
                case ChillerType.Scroll:
                    return "Scroll";
                case ChillerType.Centrifugal:
                    return "Centrifugal";
                default:
                    return "";
            }
        }

        /// <summary>
        /// Adds the display string of the chosen condenser type to the incoming dictionary and
        /// echoes it back as "ReloadCondensorType".
        /// </summary>
        private void updateCondensorType(Dictionary<string, object> data)
        {
            if (data.ContainsKey("CondensorType") && data["CondensorType"] is string)
            {
                string condensortype = Convert.ToString(data["CondensorType"]);

                m_condensorType = this.getCondensorTypeEnum(condensortype);

                // Dictionary.Add throws if the view already sent "ReloadedCondensorType"; that
                // exception reaches HandleCommandEvent and the reply is not sent.
                data.Add("ReloadedCondensorType", this.getCondensorTypeString(m_condensorType));
                var cea = this.CreateCommandEventArgs("ReloadCondensorType", data);
                FireModelPropertyChanged(this, cea);
            }
        }

        /// <summary>
        /// "Air Cooled" and any unrecognized string both give AirCooled.
        /// </summary>
        private CondensorType getCondensorTypeEnum(string condensorType)
        {
            if (condensorType == "Air Cooled")
                return CondensorType.AirCooled;
            else if (condensorType == "Water Cooled")
                return CondensorType.WaterCooled;
            else
                return CondensorType.AirCooled;
        }

        /// <summary>
        /// The result depends on m_chillerType as well as the argument. For example, with
        /// m_chillerType Centrifugal, AirCooled still shows as "Water Cooled".
        /// </summary>
        private string getCondensorTypeString(CondensorType condensorType)
        {
            string ctype = "";
            // Reassigning the parameter here affects only this call; m_condensorType is left
            // unchanged.
            if (m_chillerType == ChillerType.Centrifugal)
            {
                condensorType = CondensorType.WaterCooled;
                ctype = "Water Cooled";
            }
            else
            {
                switch (condensorType)
                {
                    case CondensorType.AirCooled:
                        ctype = "Air Cooled";
                        break;
                    case CondensorType.WaterCooled:
                        ctype = "Water Cooled";
                        break;
                }
            }

            return ctype;
        }

        /// <summary>
        /// Same pattern as updateCondensorType: it maps the string, adds the reloaded display
        /// string to the incoming data and echoes it back.
        /// </summary>
        private void updateChillerWaterResetType(Dictionary<string, object> data)
        {
            if (data.ContainsKey("ChillerWaterResetType") && data["ChillerWaterResetType"] is string)
            {
                string chillerwaterresettype = Convert.ToString(data["ChillerWaterResetType"]);

                m_chillerWaterResetType = this.getChillerWaterResetTypeEnum(chillerwaterresettype);

                // The echoed string is rebuilt from the enum, so an unknown input comes back as
                // "Fixed".
                data.Add("ReloadedChillerWaterResetType", this.getChillerWaterResetTypeString(m_chillerWaterResetType));
                var cea = this.CreateCommandEventArgs("ReloadChillerWaterResetType", data);
                FireModelPropertyChanged(this, cea);
            }
        }

        /// <summary>
        /// Matching is exact: only "Based on DBT" selects BasedonDBT, and anything else gives
        /// Fixed.
        /// </summary>
        private ChillerWaterResetType getChillerWaterResetTypeEnum(string chillerWaterResetType)
        {
            if (chillerWaterResetType == "Fixed")
                return ChillerWaterResetType.Fixed;
            else if (chillerWaterResetType == "Based on DBT")
                return ChillerWaterResetType.BasedonDBT;
            else
                return ChillerWaterResetType.Fixed;
        }

        private string getChillerWaterResetTypeString(ChillerWaterResetType chillerWaterResetType)
        {
            string ChillerWaterResetTypeStr = "";
            switch (chillerWaterResetType)
            {
                case ChillerWaterResetType.Fixed:
                    ChillerWaterResetTypeStr = "Fixed";
                    break;
                case ChillerWaterResetType.BasedonDBT:
                    ChillerWaterResetTypeStr = "Based on DBT";
                    break;
            }

            return ChillerWaterResetTypeStr;
        }

        /// <summary>
        /// Switches the shared temperature unit and converts only the water temperature field from
        /// the old unit to the new one.
        /// </summary>
        private void updateWaterTempUnit(Dictionary<string, object> data)
        {
            // A missing or non-string unit leaves the unit and the value untouched and sends no
            // reply.
            if (!data.ContainsKey("WaterTempUnit") || !(data["WaterTempUnit"] is string))
            {
                return;
            }

            try
            {
                string s = data["WaterTempUnit"] as string;

                // The old unit must be saved before m_tunit is overwritten, since the conversion
                // below goes from m_lastTUnit to m_tunit.
                m_lastTUnit = m_tunit;
                m_tunit = this.getTemperatureUnitEnum(s);
                // The value is rounded to 4 decimals before each conversion. For example,
                // 280.123456 becomes 280.1235, so repeated unit switches round again each time.
                m_waterTempVal = GetDisplayStringForUnits(Math.Round(System.Convert.ToDouble(m_waterTempVal), 4)
                                            , "Temperature", this.getTemperatureUnitString(m_lastTUnit)
                                            , this.getTemperatureUnitString(m_tunit));

                // If the conversion or either Add throws, the empty catch swallows it and no reply
                // is sent; by then m_tunit may already hold the new unit.
                data.Add("ReloadedWaterTempUnit", this.getTemperatureUnitString(m_tunit));
                data.Add("ReloadedWaterTempValue", m_waterTempVal);
                var cea = this.CreateCommandEventArgs("ReloadWaterTempUnit", data);
                FireModelPropertyChanged(this, cea);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Same steps as updateWaterTempUnit but for the condenser water supply temperature; it
        /// also moves the shared m_tunit.
        /// </summary>
        private void updateCondensorWaterSupplyTempUnit(Dictionary<string, object> data)
        {
            if (!data.ContainsKey("CondensorWaterSupplyTempUnit") || !(data["CondensorWaterSupplyTempUnit"] is string))
            {
                return;
            }

            try
            {
                string s = data["CondensorWaterSupplyTempUnit"] as string;

                m_lastTUnit = m_tunit;
                m_tunit = this.getTemperatureUnitEnum(s);
                m_condensorWaterSupplyTempVal = GetDisplayStringForUnits(Math.Round(System.Convert.ToDouble(m_condensorWaterSupplyTempVal), 4)
                                            , "Temperature", this.getTemperatureUnitString(m_lastTUnit)
                                            , this.getTemperatureUnitString(m_tunit));

                data.Add("ReloadedCondensorWaterSupplyTempUnit", this.getTemperatureUnitString(m_tunit));
                data.Add("ReloadedCondensorWaterSupplyTempValue", m_condensorWaterSupplyTempVal);
                var cea = this.CreateCommandEventArgs("ReloadCondensorWaterSupplyTempUnit", data);
                FireModelPropertyChanged(this, cea);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Same steps again for delta T, converted under the quantity name "RelativeTemperature";
        /// it also moves the shared m_tunit.
        /// </summary>
        private void updateChillerWaterDeltaTUnit(Dictionary<string, object> data)
        {
            if (!data.ContainsKey("ChillerWaterDeltaTUnit") || !(data["ChillerWaterDeltaTUnit"] is string))
            {
                return;
            }

            try
            {
                string s = data["ChillerWaterDeltaTUnit"] as string;

                m_lastTUnit = m_tunit;
                m_tunit = this.getTemperatureUnitEnum(s);
                m_chillerWaterDeltaTVal = GetDisplayStringForUnits(Math.Round(System.Convert.ToDouble(m_chillerWaterDeltaTVal), 4)
                                            , "RelativeTemperature", this.getTemperatureUnitString(m_lastTUnit)
                                            , this.getTemperatureUnitString(m_tunit));

                data.Add("ReloadedChillerWaterDeltaTUnit", this.getTemperatureUnitString(m_tunit));
                data.Add("ReloadedChillerWaterDeltaTValue", m_chillerWaterDeltaTVal);
                var cea = this.CreateCommandEventArgs("ReloadChillerWaterDeltaTUnit", data);
                FireModelPropertyChanged(this, cea);
            }
            catch
            {
            }
        }    

        /// <summary>
        /// Case-sensitive; an empty or unknown string maps to K.
        /// </summary>
        private TemperatureUnit getTemperatureUnitEnum(string unitString)
        {
            switch (unitString)
            {
                case "K":
                    return TemperatureUnit.K;
                case "R":
                    return TemperatureUnit.R;
                case "F":
                    return TemperatureUnit.F;
                case "C":
                    return TemperatureUnit.C;
                default:
                    return TemperatureUnit.K;
            }
        }

        /// <summary>
        /// Inverse of getTemperatureUnitEnum, so a round trip through both methods gives back any
        /// of the four strings unchanged.
        /// </summary>
        private string getTemperatureUnitString(TemperatureUnit unit)
        {
            switch (unit)
            {
                case TemperatureUnit.K:
                    return "K";
                case TemperatureUnit.R:
                    return "R";
                case TemperatureUnit.F:
                    return "F";
                case TemperatureUnit.C:
                    return "C";
                default:
                    return "";
            }
        }

        /// <summary>
        /// Capacity has its own unit pair (m_ccunit and m_lastCCUnit), so changing it does not
        /// touch the temperature unit.
        /// </summary>
        private void updateRatedCapacityUnit(Dictionary<string, object> data)
        {
            if (!data.ContainsKey("RatedCapacityUnit") || !(data["RatedCapacityUnit"] is string))
            {
                return;
            }

            try
            {
                string s = data["RatedCapacityUnit"] as string;

                m_lastCCUnit = m_ccunit;
                m_ccunit = this.getCoolingCapacityUnitEnum(s);
                // The conversion goes from the previous capacity unit to the new one. Because an
                // unrecognized unit string maps to KW, an unknown choice converts the value into
                // kW.
                m_ratedcapacityVal = GetDisplayStringForUnits(Math.Round(System.Convert.ToDouble(m_ratedcapacityVal), 4)
                                            , "CoolingCapacity", this.getCoolingCapacityUnitString(m_lastCCUnit)
                                            , this.getCoolingCapacityUnitString(m_ccunit));

                data.Add("ReloadedRatedCapacityUnit", this.getCoolingCapacityUnitString(m_ccunit));
                data.Add("ReloadedRatedCapacityValue", m_ratedcapacityVal);
                var cea = this.CreateCommandEventArgs("ReloadRatedCapacityUnit", data);
                FireModelPropertyChanged(this, cea);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Case-sensitive: "KW" or "Kw" is not "kW" and takes the default branch, which also gives
        /// KW.
        /// </summary>
        private CoolingCapacityUnit getCoolingCapacityUnitEnum(string unitString)
        {
            switch (unitString)
            {
                case "W":
                    return CoolingCapacityUnit.W;
                case "erg/s":
                    return CoolingCapacityUnit.ERG_S;
                case "ft-lbf/s":
                    return CoolingCapacityUnit.FT_LBF_S;
                case "Btu/h":
                    return CoolingCapacityUnit.BTU_H;
                case "hp":
                    return CoolingCapacityUnit.HP;
                case "ton":
                    return CoolingCapacityUnit.TON;
                case "kW":
                default:
                    return CoolingCapacityUnit.KW;
            }
        }

        private string getCoolingCapacityUnitString(CoolingCapacityUnit unit)
        {
            switch (unit)
            {
                case CoolingCapacityUnit.W:
                    return "W";
                case CoolingCapacityUnit.ERG_S:
                    return "erg/s";
                case CoolingCapacityUnit.FT_LBF_S:
                    return "ft-lbf/s";
                case CoolingCapacityUnit.BTU_H:
                    return "Btu/h";
                case CoolingCapacityUnit.HP:
                    return "hp";
                case CoolingCapacityUnit.TON:
                    return "ton";
                case CoolingCapacityUnit.KW:
                    return "kW";
                default:
                    return "";
            }
        }

        /// <summary>
        /// Commits the edit. It converts the view's values from the current display units back to K
        /// and W, writes them and the pending types onto the chiller, marks the document changed
        /// and echoes the stored values back.
        /// </summary>
        private void updateData(Dictionary<string, object> data)
        {
            try
            {
                // All five keys must be present with exactly these types, or nothing happens and
                // no reply is sent; a boxed int, for example, fails "is double". The on/off key
                // read here is "ChillerOnMode", not the "ChillerOnModeData" key that populateData
                // sends out.
                if (data.ContainsKey("WaterTemperatureData") && data["WaterTemperatureData"] is double
                    && data.ContainsKey("CondensorWaterSupplyTempData") && data["CondensorWaterSupplyTempData"] is double
                    && data.ContainsKey("ChillerWaterDeltaTData") && data["ChillerWaterDeltaTData"] is double
                    && data.ContainsKey("RatedCapacityData") && data["RatedCapacityData"] is double
                    && data.ContainsKey("ChillerOnMode") && data["ChillerOnMode"] is bool)
                {

                    var waterTemp = Convert.ToDouble(data["WaterTemperatureData"]);
                    var condensorWaterSupplyTemp = Convert.ToDouble(data["CondensorWaterSupplyTempData"]);
                    var chillerWaterDeltaT = Convert.ToDouble(data["ChillerWaterDeltaTData"]);
                    var ratedCapacity = Convert.ToDouble(data["RatedCapacityData"]);
                    var chillerOn = Convert.ToBoolean(data["ChillerOnMode"]);

                    // Every value is read in the current display unit, so a temperature typed
                    // after another field's unit change is taken in that newer unit. For example,
                    // with m_tunit C, an input of 7 is converted from "C" to "K".
                    var waterTempData = GetDisplayStringForUnits(waterTemp, "Temperature"
                                                                    , this.getTemperatureUnitString(m_tunit)
                                                                    , this.getTemperatureUnitString(TemperatureUnit.K));
                    var condensorWaterSupplyTempData = GetDisplayStringForUnits(condensorWaterSupplyTemp, "Temperature"
                                                                    , this.getTemperatureUnitString(m_tunit)
                                                                    , this.getTemperatureUnitString(TemperatureUnit.K));
                    // Delta T goes back under "RelativeTemperature", the same quantity name used
                    // when it was converted for display.
                    var chillerWaterDeltaTData = GetDisplayStringForUnits(chillerWaterDeltaT, "RelativeTemperature"
                                                                    , this.getTemperatureUnitString(m_tunit)
                                                                    , this.getTemperatureUnitString(TemperatureUnit.K));
                    var ratedCapacityData = GetDisplayStringForUnits(ratedCapacity, "CoolingCapacity"
                                                                    , this.getCoolingCapacityUnitString(m_ccunit)
                                                                    , this.getCoolingCapacityUnitString(CoolingCapacityUnit.W));

                    // All conversions finish before this first write, so a failing conversion
                    // leaves the chiller unchanged.
                    this.m_chiller.WaterTemperature.Value = waterTempData;
                    this.m_chiller.CondensorWaterSupplyTemperature.Value = condensorWaterSupplyTempData;
                    this.m_chiller.ChillerWaterDeltaT.Value = chillerWaterDeltaTData;
                    this.m_chiller.RatedCapacity.Value = ratedCapacityData;
                    this.m_chiller.ChillerOn.Value = chillerOn;

                    // The type choices made through the Update*Type commands reach the chiller
                    // only at this point.
                    this.m_chiller.ChillersType = this.m_chillerType;
                    this.m_chiller.CondensorsType = this.m_condensorType;
                    this.m_chiller.ChillersWaterResetType = this.m_chillerWaterResetType;
                    this.Context.CurrentRootDocument.DocumentHasChanged(this.Context);

                    // The echoed values are in the stored units (K and W), not the display units.
                    // These Add calls throw if a key is already present, but only after the
                    // chiller has been updated and the document marked changed.
                    data.Add("ReloadedWaterTemperatureData", waterTempData);
                    data.Add("ReloadedCondensorWaterSupplyTempData", condensorWaterSupplyTempData);
                    data.Add("ReloadedChillerWaterDeltaTData", chillerWaterDeltaTData);
                    data.Add("ReloadedRatedCapacityData", ratedCapacityData);
                    data.Add("ReloadedChillerOnMode", chillerOn);

                    var cea = this.CreateCommandEventArgs("ReloadData", data);
                    FireModelPropertyChanged(this, cea);
                }
            }
            catch (Exception ex)
            {
                // The message is prefixed and rethrown, so HandleCommandEvent hands it to the
                // message library; the original exception's type and stack trace are not kept.
                throw new Exception("Invalid Input Data.\n" + ex.Message);
            }
        }

        private void restoreData(Dictionary<string, object> data)
        {
        }
    }  
}
