/*
 * Backs the editor dialog for one Crac's air handling values. Load takes the selected unit from
 * the context, and populateData converts its values into the user's preferred units and sends them
 * to the view in an UpdateAndShowDialog command. HandleCommandEvent then routes view commands to
 * handlers that write edits back to the unit. When the package has a child named Report,
 * populateData instead reads two CSV files from the session's Report\CFD_Data folder and
 * overwrites the AHU values of matching units in the document's CracContainer. The display unit
 * fields set by populateData are the ones updateData converts back from, so Load must run before
 * any command is handled.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Singletons;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Controllers;
using System.Diagnostics;

namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// Class for AHU Editor Form.
    /// </summary>
    public class AHUEditorModel : ModelBase
    {
        /// <summary>
        /// Display units for air flow; getFlowRateUnitEnum and getFlowRateUnitString translate
        /// between these members and the strings "cfm" and "m3/s" passed to the unit conversions.
        /// </summary>
        private enum FlowRateUnit : int
        {
            CFM,
            M3_S
        }

        /// <summary>
        /// Display units for temperature, written as "K", "R", "F" and "C". In the non-report path,
        /// values read from and written to the Crac are in K.
        /// </summary>
        private enum TemperatureUnit : int
        {
            K,
            R,
            F,
            C
        }

        /// <summary>
        /// Display units for pressure, written as "Pa", "mmHg", "in H2O", "lbf/in2" and "lbf/ft2".
        /// In the non-report path, stored values are in Pa.
        /// </summary>
        private enum PressureUnit : int
        {
            PA,
            MMHG,
            INH2O,
            LBF_IN2,
            LBF_FT2
        }

        /// <summary>
        /// Display units for cooling capacity, written as "W", "erg/s", "ft-lbf/s", "Btu/h", "hp",
        /// "ton" and "kW". In the non-report path, stored values are in W.
        /// </summary>
        private enum CoolingCapacityUnit : int
        {
            W,
            ERG_S,
            FT_LBF_S,
            BTU_H,
            HP,
            TON,
            KW
        }
        #region Fields

        /// <summary>
        /// Display unit for static pressure. populateData sets it from the Pressure preference, and
        /// updateData treats it as the unit the dialog's pressure value arrives in.
        /// </summary>
        PressureUnit m_punit = PressureUnit.PA;
        PressureUnit m_lastPUnit = PressureUnit.PA;
        /// <summary>
        /// Display unit for both supply and return temperature. It is sent as SupplyTempUnit and
        /// ReturnTempUnit and used in updateData to convert both temperatures back to K.
        /// </summary>
        TemperatureUnit m_tunit = TemperatureUnit.K;
        TemperatureUnit m_lastTUnit = TemperatureUnit.K;
        /// <summary>
        /// The unit being edited. Every handler that writes values dereferences it, so it must be
        /// set by Load first.
        /// </summary>
        Crac m_crac = null;
        /// <summary>
        /// Display unit for air flow rate. It is set from the VolumeFlowRate preference and is the
        /// source unit for converting the edited flow back to m3/s.
        /// </summary>
        FlowRateUnit m_funit = FlowRateUnit.M3_S;
        FlowRateUnit m_lastFUnit = FlowRateUnit.M3_S;
        /// <summary>
        /// Display unit for cooling capacity. It is set from the CoolingCapacity preference and is
        /// the source unit for converting the edited capacity back to W.
        /// </summary>
        CoolingCapacityUnit m_ccunit = CoolingCapacityUnit.KW;
        CoolingCapacityUnit m_lastCCUnit = CoolingCapacityUnit.KW;

        /// <summary>
        /// Set by the UpdateAirFlowSpecMethod command. populateData only reads it, turning it into
        /// the AirFlowSpecMethod text for the view.
        /// </summary>
        AirFlowMethod m_airFlowMethod;

        /// <summary>
        /// Holds the unit chosen through UpdateAirFlowRateUnit. The flow conversions in
        /// populateData and updateData go by m_funit instead.
        /// </summary>
        FlowRateUnit m_airFlowRate;

        /// <summary>
        /// Holds the unit chosen through UpdateSupplyAirAvgTemperatureUnit. Temperature conversions
        /// go by m_tunit instead.
        /// </summary>
        TemperatureUnit m_supplyAirAvgTemperatureUnit;

        /// <summary>
        /// Holds the unit chosen through UpdateReturnAirAvgTemperatureUnit. Temperature conversions
        /// go by m_tunit instead.
        /// </summary>
        TemperatureUnit m_returnAirAvgTemperatureUnit;

        /// <summary>
        /// Holds the unit chosen through UpdateCoolingCapacityUnit. Capacity conversions go by
        /// m_ccunit instead.
        /// </summary>
        CoolingCapacityUnit m_coolingCapacityUnit;

        /// <summary>
        /// Holds the unit chosen through UpdateSupplyFanStaticPressureUnit. Pressure conversions go
        /// by m_punit instead.
        /// </summary>
        PressureUnit m_supplyFanStaticPressureUnit;

        /// <summary>
        /// The values placed in the dialog payload, in display units. populateData resets them to
        /// zero and then fills them from the unit or from the report files.
        /// </summary>
        double m_flowRate;
        double m_supplyTemp;
        double m_returnTemp;
        double m_coolingCapacity;
        double m_supplyfanEfficiency;
        double m_supplyFanStaticPressure;
        double m_minFanFraction;
        #endregion Fields

        #region Constructors
        /// <summary>
        /// Nothing is read here; the Crac and the display units are only picked up when Load runs.
        /// </summary>
        public AHUEditorModel(ICommContext context) : base(context) { }
        #endregion Constructors

        #region Methods

        #region Public Methods
        /// <summary>
        /// Dispatches a view command by name to its handler, passing the command's data dictionary
        /// along. Any exception a handler throws, including the wrapped one from updateData, is
        /// caught here and handed to the application's Messages library instead of reaching the
        /// view.
        /// </summary>
        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            try
            {
                // Names are compared exactly, and a command name not listed here falls through and
                // does nothing.
                switch (args.CommandName)
                {
                    case "UpdateName":
                        {
                            this.updateName(args.Data);
                            break;
                        }
                    case "UpdateAirFlowSpecMethod":
                        {
                            this.updateAirFlowSpecMethod(args.Data);
                            break;
                        }
                    case "UpdateAirFlowRateUnit":
                        {
                            this.updateAirFlowRateUnit(args.Data);
                            break;
                        }
                    case "UpdateSupplyAirAvgTemperatureUnit":
                        {
                            this.updateSupplyAirAvgTemperatureUnit(args.Data);
                            break;
                        }
                    case "UpdateReturnAirAvgTemperatureUnit":
                        {
                            this.updateReturnAirAvgTemperatureUnit(args.Data);
                            break;
                        }
                    case "UpdateCoolingCapacityUnit":
                        {
                            this.updateCoolingCapacityUnit(args.Data);
                            break;
                        }
                    case "UpdateSupplyFanStaticPressureUnit":
                        {
                            this.updateSupplyFanStaticPressureUnit(args.Data);
                            break;
                        }
                    case "UpdateData":
                        {
                            this.updateData(args.Data);
                            break;
                        }
                }
            }
            catch (Exception ex)
            {
                ((MessageLibrary)this.CoolSimApplication["Messages"]).AddException(ex, this.Context);
            }

        }

        /// <summary>
        /// Must run before any command is handled, since it sets m_crac and, through populateData,
        /// the display units that later conversions depend on.
        /// </summary>
        public override void Load()
        {
            object data = this.Context.GetDataItem("SelectedCRAC");
            // The is test is false for null as well as for other types, so a missing entry and a
            // wrong type both leave m_crac unset and reach the throw below.
            if (data is Crac)
            {
                this.m_crac = data as Crac;
            }

            if (this.m_crac == null)
            {
                // Load has no catch, so this exception goes to the caller rather than to the
                // Messages library.
                throw new Exception("Invalid Input Data");
            }
            // populateData ends by firing UpdateAndShowDialog, so the view receives its first data
            // from this call.
            this.populateData();
        }

        #endregion Public Methods

        #region Private Methods
        /// <summary>
        /// Resets the dialog values, resolves the preferred units, fills the values from either the
        /// Crac or the report CSV files, and sends everything to the view. Units are looked up as
        /// strings and mapped to the enum fields; the strings are kept for the conversions.
        /// </summary>
        private void populateData()
        {
            this.m_flowRate = 0; //default value
            this.m_supplyTemp = 0; //default value
            this.m_returnTemp = 0; //default value
            this.m_coolingCapacity = 0; //default value
            this.m_supplyfanEfficiency = 0; //default value
            this.m_supplyFanStaticPressure = 0; //default value
            this.m_minFanFraction = 0; //default value
            this.m_tunit = TemperatureUnit.K; //default unit
            string temperatureUnitString = this.CoolSimApplication.GetPreferredUnitsForQuantity("Temperature", this.Context);
            this.m_tunit = this.getTemperatureUnitEnum(temperatureUnitString);
            // Each default set in this block is replaced at once by the lookup result. An
            // unrecognised preference string falls to the lookup's own default, which for cooling
            // capacity is KW rather than the W assigned just before it.
            this.m_ccunit = CoolingCapacityUnit.W; //default unit
            string coolingCapacityUnitString = this.CoolSimApplication.GetPreferredUnitsForQuantity("CoolingCapacity", this.Context);
            this.m_ccunit = this.getCoolingCapacityUnitEnum(coolingCapacityUnitString);
            this.m_funit = FlowRateUnit.M3_S; //default unit
            string volumeFlowRateUnitString = this.CoolSimApplication.GetPreferredUnitsForQuantity("VolumeFlowRate", this.Context);
            this.m_funit = this.getFlowRateUnitEnum(volumeFlowRateUnitString);
            this.m_punit = PressureUnit.PA; //default unit							   
            string pressureUnitString = this.CoolSimApplication.GetPreferredUnitsForQuantity("Pressure", this.Context);
            this.m_punit = this.getPressureUnitEnum(pressureUnitString);

            CoolSimApplication csa = (CoolSimApplication)this.Context.CurrentApplication;
            var appSpec = csa.AppSpec;
            // The package is needed to test for the Report child and, in the report path, for its
            // name as the project folder.
            CoolSimPackage pkg = (CoolSimPackage)csa.CurrentContext.CurrentPackage;

            // Without a Report child, the values come from the unit's stored AHU values. With one,
            // they come from the CFD result files.
            if (pkg.GetChildByName("Report") == null)
            {
                // Stored values are converted from m3/s, K, W and Pa to the preferred unit
                // strings. For example, 0.5 m3/s with a cfm preference becomes about 1059.4.
                this.m_flowRate = this.GetDisplayStringForUnits(this.m_crac.AHUFlowRate.Value, "VolumeFlowRate", this.getFlowRateUnitString(FlowRateUnit.M3_S), volumeFlowRateUnitString);
                this.m_supplyTemp = this.GetDisplayStringForUnits(this.m_crac.AHUSupplyTemperature.Value, "Temperature", this.getTemperatureUnitString(TemperatureUnit.K), temperatureUnitString);
                this.m_returnTemp = this.GetDisplayStringForUnits(this.m_crac.AHUReturnTemperature.Value, "Temperature", this.getTemperatureUnitString(TemperatureUnit.K), temperatureUnitString);
                this.m_coolingCapacity = this.GetDisplayStringForUnits(this.m_crac.AHUCoolingCapacity.Value, "CoolingCapacity", this.getCoolingCapacityUnitString(CoolingCapacityUnit.W), coolingCapacityUnitString);
                this.m_supplyFanStaticPressure = this.GetDisplayStringForUnits(this.m_crac.AHUStaticPressure.Value, "Pressure", this.getPressureUnitString(PressureUnit.PA), pressureUnitString);
                // Efficiency and minimum fan fraction have no units and are copied without
                // conversion.
                this.m_supplyfanEfficiency = this.m_crac.SupplyFanEfficiency.Value;
                this.m_minFanFraction = this.m_crac.MinimunFanFraction.Value;
            }
            else
            {
                // Each list holds one CSV column as text. The header row is dropped later, so
                // indexes in all lists refer to the same data row.
                var CracIdList = new List<string>();
                var HeatLoadList = new List<string>();
                var InletTempList = new List<string>();
                var OutletTempList = new List<string>();
                var FlowRateList = new List<string>();
                var DeltaPList = new List<string>();
                double CoolingCapacityVal = 0;
                double FlowRateVal = 0;
                double TempVal = 0;
                string Powerunits = "";
                string Flowunits = "";
                string Tempunits = "";
                string Pressureunits = "";
                // The session folder name includes this process's id. The files are therefore
                // looked for under Sessions\<pid>_session\<package name>\Report\CFD_Data inside
                // the working directory.
                var currentID = Process.GetCurrentProcess().Id;
                var sessionDir = Path.Combine(this.Context.CurrentApplication.GetWorkingDirectory(this.Context), @"Sessions", currentID.ToString() + "_session");
                string projectName = "";
                projectName = pkg.Name;
                var ProjDir = Path.Combine(sessionDir, projectName) + @"\Report\" + @"CFD_Data";
                var FilePath = Path.Combine(ProjDir, @"cracConvData.csv");
                // File.OpenRead throws if either file is missing, and the exception leaves
                // populateData and then Load.
                StreamReader srconv = new StreamReader(File.OpenRead(FilePath));
                var Prefpath = Path.Combine(ProjDir, @"userPrefUnits.csv");
                StreamReader srPref = new StreamReader(File.OpenRead(Prefpath));
                var PrefValues = new List<string>();
                // Only the second comma-separated field of each line is kept. A line without a
                // comma makes values[1] throw.
                while (!srPref.EndOfStream)
                {
                    var line = srPref.ReadLine();
                    var values = line.Split(',');
                    PrefValues.Add(values[1]);
                }
                // Skip(1) drops the header line, so the next four entries are read by position as
                // the power, temperature, flow and pressure units. The file therefore needs at
                // least five lines.
                PrefValues = PrefValues.Skip(1).ToList();
                Powerunits = PrefValues[0];
                Tempunits = PrefValues[1];
                Flowunits = PrefValues[2];
                // Double quotes are removed from the pressure unit only, before it is passed as a
                // source unit to the conversion.
                Pressureunits = PrefValues[3].Replace("\"", "");
                // Columns are read by position as id, heat load, inlet temperature, outlet
                // temperature, flow rate and pressure drop. A row with fewer than six fields
                // throws.
                while (!srconv.EndOfStream)
                {
                    var line = srconv.ReadLine();
                    var values = line.Split(',');
                    CracIdList.Add(values[0]);
                    HeatLoadList.Add(values[1]);
                    InletTempList.Add(values[2]);
                    OutletTempList.Add(values[3]);
                    FlowRateList.Add(values[4]);
                    DeltaPList.Add(values[5]);
                }
                // The header is dropped from every column alike, so index n still points to the
                // same data row in each list.
                CracIdList = CracIdList.Skip(1).ToList();
                HeatLoadList = HeatLoadList.Skip(1).ToList();
                InletTempList = InletTempList.Skip(1).ToList();
                OutletTempList = OutletTempList.Skip(1).ToList();
                FlowRateList = FlowRateList.Skip(1).ToList();
                DeltaPList = DeltaPList.Skip(1).ToList();
                // double.Parse uses the current culture. A non-numeric cell throws
                // FormatException, which leaves Load.
                List<double> HeatLoadListN = HeatLoadList.Select(x => double.Parse(x)).ToList();
                List<double> InletTempListN = InletTempList.Select(x => double.Parse(x)).ToList();
                List<double> OutletTempListN = OutletTempList.Select(x => double.Parse(x)).ToList();
                List<double> FlowRateListN = FlowRateList.Select(x => double.Parse(x)).ToList();
                List<double> DeltaPListN = DeltaPList.Select(x => double.Parse(x)).ToList();
                var cracData = new Dictionary<string, object>();
                cracData.Add("CracIDList", CracIdList);
                cracData.Add("HeatLoadList", HeatLoadListN);
                cracData.Add("InletTempList", InletTempListN);
                cracData.Add("OutletTempList", OutletTempListN);
                cracData.Add("FlowRateList", FlowRateListN);
                cracData.Add("DeltaPList", DeltaPListN);
                // Index [0] takes the first CracContainer found and throws if there is none.
                var cracCont = (CracContainer)csa.CurrentContext.CurrentRootDocument.GetCommChildrenByType("CracContainer", true)[0];
                if (cracCont.Count != 0)
                {
                    // Every unit in the container is checked, not only m_crac. Each one whose Name
                    // equals a file id gets that row's values written to its AHU properties.
                    foreach (Crac cr in cracCont)
                    {
                        if (cracData.ContainsKey("CracIDList"))
                        {
                            var TestLst = cracData["CracIDList"] as List<string>;
                            foreach (var s in TestLst)
                            {
                                if (cr.Name == s.ToString())
                                {
                                    // IndexOf returns the first row with this id, so if an id
                                    // repeats in the file, each match uses the first row's
                                    // numbers.
                                    int ind = TestLst.IndexOf(s);
                                    // The single | evaluates all five comparisons. A zero in any
                                    // column sends the unit to the fixed values below instead of
                                    // the row's numbers.
                                    if (HeatLoadListN[ind] == 0 | InletTempListN[ind] == 0 | OutletTempListN[ind] == 0 | FlowRateListN[ind] == 0 | DeltaPListN[ind] == 0)
                                    {
                                        // Each fallback converts the value 1 between the named
                                        // units; 1 kW to W, for example, gives 1000. These results
                                        // are written to the unit but not to the dialog fields.
                                        CoolingCapacityVal = UnitsManager.Instance.ConvertDouble(1, "Power", "kW", "W");
                                        cr.AHUCoolingCapacity.Value = Convert.ToDouble(CoolingCapacityVal);
                                        FlowRateVal = UnitsManager.Instance.ConvertDouble(1, "VolumeFlowRate", "m3/s", "cfm");
                                        cr.AHUFlowRate.Value = Convert.ToDouble(FlowRateVal);
                                        TempVal = UnitsManager.Instance.ConvertDouble(1, "Temperature", "F", "K");
                                        cr.AHUSupplyTemperature.Value = Convert.ToDouble(TempVal);
                                        TempVal = UnitsManager.Instance.ConvertDouble(1, "Temperature", "F", "K");
                                        cr.AHUReturnTemperature.Value = Convert.ToDouble(TempVal);
                                        double val = UnitsManager.Instance.ConvertDouble(1, "Pressure", "Pa", "in H2O");
                                        cr.AHUStaticPressure.Value = Convert.ToDouble(val);
                                    }
                                    else
                                    {
                                        // Each row value is converted from the units in
                                        // userPrefUnits.csv to the user's preferred unit and
                                        // stored on the unit in that form. The dialog field takes
                                        // the same value, so after the loop the fields hold the
                                        // numbers of the last matched unit processed.
                                        string cap = csa.GetPreferredUnitsForQuantity("Power", Context);
                                        cr.AHUCoolingCapacity.Value = this.GetDisplayStringForUnits(HeatLoadListN[ind], "Power", Powerunits, cap);
                                        m_coolingCapacity = cr.AHUCoolingCapacity.Value;
                                        string flow = csa.GetPreferredUnitsForQuantity("VolumeFlowRate", Context);
                                        cr.AHUFlowRate.Value = this.GetDisplayStringForUnits(FlowRateListN[ind], "VolumeFlowRate", Flowunits, flow);
                                        m_flowRate = cr.AHUFlowRate.Value;
                                        string supplyTempUnits = csa.GetPreferredUnitsForQuantity("Temperature", Context);
                                        // The outlet temperature column becomes the supply
                                        // temperature, and the inlet column below becomes the
                                        // return temperature.
                                        cr.AHUSupplyTemperature.Value = this.GetDisplayStringForUnits(OutletTempListN[ind], "Temperature", Tempunits, supplyTempUnits);
                                        m_supplyTemp = cr.AHUSupplyTemperature.Value;
                                        string returnTempUnits = csa.GetPreferredUnitsForQuantity("Temperature", Context);
                                        cr.AHUReturnTemperature.Value = this.GetDisplayStringForUnits(InletTempListN[ind], "Temperature", Tempunits, returnTempUnits);
                                        m_returnTemp = cr.AHUReturnTemperature.Value;
                                        string press = csa.GetPreferredUnitsForQuantity("Pressure", Context);
                                        cr.AHUStaticPressure.Value = this.GetDisplayStringForUnits(DeltaPListN[ind], "Pressure", Pressureunits, press);
                                        m_supplyFanStaticPressure = cr.AHUStaticPressure.Value;
                                    }
                                }
                            }
                        }
                    }
                }
                // These two are not in the CFD files, so they still come from the selected unit.
                this.m_supplyfanEfficiency = this.m_crac.SupplyFanEfficiency.Value;
                this.m_minFanFraction = this.m_crac.MinimunFanFraction.Value;
            }

            // Both temperature unit entries come from m_tunit. The air flow method text comes from
            // m_airFlowMethod, whatever value it holds.
            var data = new Dictionary<string, object>
            {
                { "AHUName", this.m_crac.Name },
                { "AirFlowRateData", this.m_flowRate },
                { "SupplyTemperatureData", this.m_supplyTemp },
                { "ReturnTemperatureData", this.m_returnTemp },
                { "CoolingCapacityData", this.m_coolingCapacity },
                { "SupplyFanStaticPressureData", this.m_supplyFanStaticPressure },
                { "SupplyFanEfficiencyData", this.m_supplyfanEfficiency },
                { "MinimumFanFractionData", this.m_minFanFraction },
                { "AirFlowSpecMethod", this.getAirFlowSpecMethodString(this.m_airFlowMethod) },
                { "AirFlowRateUnit", this.getFlowRateUnitString(this.m_funit) },
                { "SupplyTempUnit", this.getTemperatureUnitString(this.m_tunit) },
                { "ReturnTempUnit", this.getTemperatureUnitString(this.m_tunit) },
                { "CoolingCapacityUnit", this.getCoolingCapacityUnitString(this.m_ccunit) },
                { "StaticPressureUnit", this.getPressureUnitString(this.m_punit) }
            };

            var commandEventArgs = this.CreateCommandEventArgs("UpdateAndShowDialog", data);

            this.FireModelPropertyChanged(this, commandEventArgs);
        }

        /// <summary>
        /// Renames the unit from the CracName entry and fires Refresh so the view reloads.
        /// </summary>
        private void updateName(Dictionary<string, object> data)
        {
            // A missing key returns before Refresh is fired, so the view gets no event at all.
            if (!data.ContainsKey("CracName"))
            {
                return;
            }
            else if (data["CracName"] is string)
            {
                string crac_name = (string)data["CracName"];
                // An empty name fires Invalid and keeps the current name. Refresh is still fired
                // after it, as it is after a non-string value.
                if (crac_name == "")
                {
                    Welvoro.Comm.Commands.CommandEventArgs invalidArgs = this.CreateCommandEventArgs("Invalid", new Dictionary<string, object>());
                    this.FireModelPropertyChanged(this, invalidArgs);

                }
                else
                {
                    // The name is passed through the base class's paraAllignedName before it is
                    // stored on the unit.
                    this.m_crac.Name = ModelBase.paraAllignedName(crac_name);
                }
            }
            Welvoro.Comm.Commands.CommandEventArgs dictionary = this.CreateCommandEventArgs("Refresh", new Dictionary<string, object>());
            this.FireModelPropertyChanged(this, dictionary);
        }

        /// <summary>
        /// Maps the method text to AirFlowMethod and stores it. It then adds the normalised text to
        /// the same dictionary it received and sends that dictionary back to the view as a
        /// ReloadAirFlowSpecMethod command.
        /// </summary>
        private void updateAirFlowSpecMethod(Dictionary<string, object> data)
        {
            if (!data.ContainsKey("AirFlowSpecMethod") || !(data["AirFlowSpecMethod"] is string))
            {
                string airFlowSpecMethodString = Convert.ToString(data["AirFlowSpecMethod"]);
                this.m_airFlowMethod = this.getAirFlowSpecMethodEnum(airFlowSpecMethodString);
                data.Add("AirFlowSpecMethod", this.getAirFlowSpecMethodString(this.m_airFlowMethod));
                CommandEventArgs commandEventArgs = this.CreateCommandEventArgs("ReloadAirFlowSpecMethod", data);
                this.FireModelPropertyChanged(this, commandEventArgs);
            }
        }

        /// <summary>
        /// Text matching none of the three labels, including a different case or spacing, maps to
        /// Constant. For example, "fan curve data" gives Constant.
        /// </summary>
        private AirFlowMethod getAirFlowSpecMethodEnum(string airFlowSpecMethod)
        {
            switch (airFlowSpecMethod)
            {
                case "Constant":
                    {
                        return AirFlowMethod.Constant;
                    }
                case "Fan Curve Data":
                    {
                        return AirFlowMethod.FanCurveData;
                    }
                case "Variable Frequency Drive":
                    {
                        return AirFlowMethod.VariableFrequencyDrive;
                    }
                default:
                    {
                        return AirFlowMethod.Constant;
                    }
            }
        }

        /// <summary>
        /// Inverse of getAirFlowSpecMethodEnum: "Fan Curve Data" becomes FanCurveData and then "Fan
        /// Curve Data" again. A value outside the three cases gives the empty string.
        /// </summary>
        private string getAirFlowSpecMethodString(AirFlowMethod airFlowSpecMethod)
        {
            switch (airFlowSpecMethod)
            {
                case AirFlowMethod.Constant:
                    {
                        return "Constant";
                    }
                case AirFlowMethod.FanCurveData:
                    {
                        return "Fan Curve Data";
                    }
                case AirFlowMethod.VariableFrequencyDrive:
                    {
                        return "Variable Frequency Drive";
                    }
                default:
                    {
                        return "";
                    }
            }
        }

        /// <summary>
        /// Parses the flow unit text into m_airFlowRate and echoes the normalised string back in a
        /// ReloadAirFlowRateUnit command, adding it to the incoming dictionary.
        /// </summary>
        private void updateAirFlowRateUnit(Dictionary<string, object> data)
        {
            if (!data.ContainsKey("AirFlowRateUnit") || !(data["AirFlowRateUnit"] is string))
            {
                string airFlowRateUnitString = Convert.ToString(data["AirFlowRateUnit"]);
                this.m_airFlowRate = this.getFlowRateUnitEnum(airFlowRateUnitString);
                data.Add("AirFlowRateUnit", this.getFlowRateUnitString(this.m_airFlowRate));
                CommandEventArgs commandEventArgs = this.CreateCommandEventArgs("ReloadAirFlowRateUnit", data);
                this.FireModelPropertyChanged(this, commandEventArgs);
            }
        }

        /// <summary>
        /// Same pattern for the supply temperature unit. The text is parsed with
        /// getTemperatureUnitEnum, and an unknown text is echoed back as "K".
        /// </summary>
        private void updateSupplyAirAvgTemperatureUnit(Dictionary<string, object> data)
        {
            if (!data.ContainsKey("SupplyAirAvgTemperatureUnit") || !(data["SupplyAirAvgTemperatureUnit"] is string))
            {
                string supplyAirAvgTemperatureUnitString = Convert.ToString(data["SupplyAirAvgTemperatureUnit"]);
                this.m_supplyAirAvgTemperatureUnit = this.getTemperatureUnitEnum(supplyAirAvgTemperatureUnitString);
                data.Add("SupplyAirAvgTemperatureUnit", this.getTemperatureUnitString(this.m_supplyAirAvgTemperatureUnit));
                CommandEventArgs commandEventArgs = this.CreateCommandEventArgs("ReloadSupplyAirAvgTemperatureUnit", data);
                this.FireModelPropertyChanged(this, commandEventArgs);
            }
        }

        /// <summary>
        /// Same pattern for the return temperature unit, stored in its own field and echoed back in
        /// ReloadReturnAirAvgTemperatureUnit.
        /// </summary>
        private void updateReturnAirAvgTemperatureUnit(Dictionary<string, object> data)
        {
            if (!data.ContainsKey("ReturnAirAvgTemperatureUnit") || !(data["ReturnAirAvgTemperatureUnit"] is string))
            {
                string returnAirAvgTemperatureUnitString = Convert.ToString(data["ReturnAirAvgTemperatureUnit"]);
                this.m_returnAirAvgTemperatureUnit = this.getTemperatureUnitEnum(returnAirAvgTemperatureUnitString);
                data.Add("ReturnAirAvgTemperatureUnit", this.getTemperatureUnitString(this.m_returnAirAvgTemperatureUnit));
                CommandEventArgs commandEventArgs = this.CreateCommandEventArgs("ReloadReturnAirAvgTemperatureUnit", data);
                this.FireModelPropertyChanged(this, commandEventArgs);
            }
        }

        /// <summary>
        /// Same pattern for the cooling capacity unit. An unknown text is echoed back as "kW", the
        /// lookup default.
        /// </summary>
        private void updateCoolingCapacityUnit(Dictionary<string, object> data)
        {
            if (!data.ContainsKey("CoolingCapacityUnit") || !(data["CoolingCapacityUnit"] is string))
            {
                string coolingCapacityUnitString = Convert.ToString(data["CoolingCapacityUnit"]);
                this.m_coolingCapacityUnit = this.getCoolingCapacityUnitEnum(coolingCapacityUnitString);
                data.Add("CoolingCapacityUnit", this.getCoolingCapacityUnitString(this.m_coolingCapacityUnit));
                CommandEventArgs commandEventArgs = this.CreateCommandEventArgs("ReloadCoolingCapacityUnit", data);
                this.FireModelPropertyChanged(this, commandEventArgs);
            }
        }

        /// <summary>
        /// Same pattern for the static pressure unit. An unknown text is echoed back as "Pa".
        /// </summary>
        private void updateSupplyFanStaticPressureUnit(Dictionary<string, object> data)
        {
            if (!data.ContainsKey("SupplyFanStaticPressureUnit") || !(data["SupplyFanStaticPressureUnit"] is string))
            {
                string supplyFanStaticPressureUnitString = Convert.ToString(data["SupplyFanStaticPressureUnit"]);
                this.m_supplyFanStaticPressureUnit = this.getPressureUnitEnum(supplyFanStaticPressureUnitString);
                data.Add("SupplyFanStaticPressureUnit", this.getPressureUnitString(this.m_supplyFanStaticPressureUnit));
                CommandEventArgs commandEventArgs = this.CreateCommandEventArgs("ReloadSupplyFanStaticPressureUnit", data);
                this.FireModelPropertyChanged(this, commandEventArgs);
            }
        }

        /// <summary>
        /// Matching is exact and case sensitive, so "c" or a string with a degree sign maps to K.
        /// </summary>
        private TemperatureUnit getTemperatureUnitEnum(string unitString)
        {
            switch (unitString)
            {
                case "K":
                    {
                        return TemperatureUnit.K;
                    }
                case "R":
                    {
                        return TemperatureUnit.R;
                    }
                case "F":
                    {
                        return TemperatureUnit.F;
                    }
                case "C":
                    {
                        return TemperatureUnit.C;
                    }
                default:
                    {
                        return TemperatureUnit.K;
                    }
            }
        }

        /// <summary>
        /// Produces the strings passed to the conversions and to the view. Values outside the four
        /// members give the empty string.
        /// </summary>
        private string getTemperatureUnitString(TemperatureUnit unit)
        {
            switch (unit)
            {
                case TemperatureUnit.K:
                    {
                        return "K";
                    }
                case TemperatureUnit.R:
                    {
                        return "R";
                    }
                case TemperatureUnit.F:
                    {
                        return "F";
                    }
                case TemperatureUnit.C:
                    {
                        return "C";
                    }
                default:
                    {
                        return "";
                    }
            }
        }

        /// <summary>
        /// Example: "in H2O" maps to INH2O and back to "in H2O" through getPressureUnitString.
        /// "psi" or "PA" maps to PA.
        /// </summary>
        private PressureUnit getPressureUnitEnum(string unitString)
        {
            switch (unitString)
            {
                case "Pa":
                    {
                        return PressureUnit.PA;
                    }
                case "mmHg":
                    {
                        return PressureUnit.MMHG;
                    }
                case "in H2O":
                    {
                        return PressureUnit.INH2O;
                    }
                case "lbf/in2":
                    {
                        return PressureUnit.LBF_IN2;
                    }
                case "lbf/ft2":
                    {
                        return PressureUnit.LBF_FT2;
                    }
                default:
                    {
                        return PressureUnit.PA;
                    }
            }
        }

        /// <summary>
        /// These strings must match the pressure unit names the conversions accept, because
        /// populateData and updateData pass them straight through.
        /// </summary>
        private string getPressureUnitString(PressureUnit unit)
        {
            switch (unit)
            {
                case PressureUnit.PA:
                    {
                        return "Pa";
                    }
                case PressureUnit.MMHG:
                    {
                        return "mmHg";
                    }
                case PressureUnit.INH2O:
                    {
                        return "in H2O";
                    }
                case PressureUnit.LBF_IN2:
                    {
                        return "lbf/in2";
                    }
                case PressureUnit.LBF_FT2:
                    {
                        return "lbf/ft2";
                    }
                default:
                    {
                        return "";
                    }
            }
        }

        /// <summary>
        /// Only "cfm" gives CFM. Anything else, including "CFM" in upper case, gives M3_S.
        /// </summary>
        private FlowRateUnit getFlowRateUnitEnum(string unitString)
        {
            switch (unitString)
            {
                case "cfm":
                    {
                        return FlowRateUnit.CFM;
                    }
                case "m3/s":
                    {
                        return FlowRateUnit.M3_S;
                    }
                default:
                    {
                        return FlowRateUnit.M3_S;
                    }
            }
        }

        /// <summary>
        /// Returns the flow strings used both as conversion unit names and as the AirFlowRateUnit
        /// text for the view.
        /// </summary>
        private string getFlowRateUnitString(FlowRateUnit unit)
        {
            switch (unit)
            {
                case FlowRateUnit.CFM:
                    {
                        return "cfm";
                    }
                case FlowRateUnit.M3_S:
                    {
                        return "m3/s";
                    }
                default:
                    {
                        return "";
                    }
            }
        }

        /// <summary>
        /// Anything other than "Temperature" maps to PressureType, so "Pressure" and an unknown
        /// string give the same result.
        /// </summary>
        private SensorType getSensorTypeEnum(string typeString)
        {
            switch (typeString)
            {
                case "Pressure":
                    {
                        return SensorType.PressureType;
                    }
                case "Temperature":
                    {
                        return SensorType.TemperatureType;
                    }
                default:
                    {
                        return SensorType.PressureType;
                    }
            }
        }

        /// <summary>
        /// Seven strings are recognised. Anything else, including "KW" in upper case, maps to KW.
        /// </summary>
        private CoolingCapacityUnit getCoolingCapacityUnitEnum(string unitString)
        {
            switch (unitString)
            {
                case "W":
                    {
                        return CoolingCapacityUnit.W;
                    }
                case "erg/s":
                    {
                        return CoolingCapacityUnit.ERG_S;
                    }
                case "ft-lbf/s":
                    {
                        return CoolingCapacityUnit.FT_LBF_S;
                    }
                case "Btu/h":
                    {
                        return CoolingCapacityUnit.BTU_H;
                    }
                case "hp":
                    {
                        return CoolingCapacityUnit.HP;
                    }
                case "ton":
                    {
                        return CoolingCapacityUnit.TON;
                    }
                case "kW":
                    {
                        return CoolingCapacityUnit.KW;
                    }
                default:
                    {
                        return CoolingCapacityUnit.KW;
                    }
            }
        }

        /// <summary>
        /// Returns the capacity strings passed to the CoolingCapacity conversions. Values outside
        /// the seven members give the empty string.
        /// </summary>
        private string getCoolingCapacityUnitString(CoolingCapacityUnit unit)
        {
            switch (unit)
            {
                case CoolingCapacityUnit.W:
                    {
                        return "W";
                    }
                case CoolingCapacityUnit.ERG_S:
                    {
                        return "erg/s";
                    }
                case CoolingCapacityUnit.FT_LBF_S:
                    {
                        return "ft-lbf/s";
                    }
                case CoolingCapacityUnit.BTU_H:
                    {
                        return "Btu/h";
                    }
                case CoolingCapacityUnit.HP:
                    {
                        return "hp";
                    }
                case CoolingCapacityUnit.TON:
                    {
                        return "ton";
                    }
                case CoolingCapacityUnit.KW:
                    {
                        return "kW";
                    }
                default:
                    {
                        return "";
                    }
            }
        }

        /// <summary>
        /// Converts the dialog's edited values back to storage units, writes most of them to
        /// m_crac, and returns the converted numbers to the view in a ReloadData command.
        /// </summary>
        private void updateData(Dictionary<string, object> data)
        {
            // Nothing happens unless all seven keys are present and hold boxed double values. An
            // int 5 instead of 5.0 fails the is double test, and the whole update is skipped
            // without an event.
            try
            {

                //update data corresponding AHUEditor Dialog Box
                if (data.ContainsKey("AirFlowRateData") && data["AirFlowRateData"] is double &&
                    data.ContainsKey("SupplyAirAvgTempData") && data["SupplyAirAvgTempData"] is double &&
                    data.ContainsKey("ReturnAirAvgTempData") && data["ReturnAirAvgTempData"] is double &&
                    data.ContainsKey("CoolingCapacityData") && data["CoolingCapacityData"] is double &&
                    data.ContainsKey("SupplyFanEfficiencyData") && data["SupplyFanEfficiencyData"] is double &&
                    data.ContainsKey("SupplyFanStaticPressureData") && data["SupplyFanStaticPressureData"] is double &&
                    data.ContainsKey("MinFanFractionData") && data["MinFanFractionData"] is double)
                {
                    double airFlowRateData = (double)data["AirFlowRateData"];
                    double supplyAirAvgTempData = (double)data["SupplyAirAvgTempData"];
                    double returnAirAvgTempData = (double)data["ReturnAirAvgTempData"];
                    double coolingCapacityData = (double)data["CoolingCapacityData"];
                    double supplyFanEfficiencyData = (double)data["SupplyFanEfficiencyData"];
                    double supplyFanStaticPressureData = (double)data["SupplyFanStaticPressureData"];
                    double minFanFractionData = (double)data["MinFanFractionData"];

                    // Each value is converted from the display unit chosen in populateData back to
                    // storage units. For example, 68 with m_tunit set to F becomes 293.15 K.
                    double airFlowRate = this.GetDisplayStringForUnits(airFlowRateData, "VolumeFlowRate", this.getFlowRateUnitString(this.m_funit), this.getFlowRateUnitString(FlowRateUnit.M3_S));
                    double supplyAirAvgTemp = this.GetDisplayStringForUnits(supplyAirAvgTempData, "Temperature", this.getTemperatureUnitString(this.m_tunit), this.getTemperatureUnitString(TemperatureUnit.K));
                    double returnAirAvgTemp = this.GetDisplayStringForUnits(returnAirAvgTempData, "Temperature", this.getTemperatureUnitString(this.m_tunit), this.getTemperatureUnitString(TemperatureUnit.K));
                    double coolingCapacity = this.GetDisplayStringForUnits(coolingCapacityData, "CoolingCapacity", this.getCoolingCapacityUnitString(this.m_ccunit), this.getCoolingCapacityUnitString(CoolingCapacityUnit.W));
                    double supplyFanStaticPressure = this.GetDisplayStringForUnits(supplyFanStaticPressureData, "Pressure", this.getPressureUnitString(this.m_punit), this.getPressureUnitString(PressureUnit.PA));

                    // The flow rate, supply temperature, capacity, fan efficiency and minimum fan
                    // fraction are written to the unit's AHU values, which populateData reads.
                    this.m_crac.AHUFlowRate.Value = airFlowRate;
                    this.m_crac.AHUSupplyTemperature.Value = supplyAirAvgTemp;
                    this.m_crac.AHUCoolingCapacity.Value = coolingCapacity;
                    this.m_crac.SupplyFanEfficiency.Value = supplyFanEfficiencyData;
                    this.m_crac.MinimunFanFraction.Value = minFanFractionData;


                    // The converted values are added to the incoming dictionary under new Reloaded
                    // keys. Add throws if any of those keys is already there, and that exception
                    // is wrapped by the catch below.
                    data.Add("ReloadedAirFlowRateData", airFlowRate);
                    data.Add("ReloadedSupplyAirAvgTempData", supplyAirAvgTemp);
                    data.Add("ReloadedReturnAirAvgTempData", returnAirAvgTemp);
                    data.Add("ReloadedCoolingCapacityData", coolingCapacity);
                    data.Add("ReloadedSupplyFanEfficiencyData", supplyFanEfficiencyData);
                    data.Add("ReloadedSupplyFanStaticPressureData", supplyFanStaticPressure);
                    data.Add("ReloadedMinFanFractionData", minFanFractionData);
                    CommandEventArgs commandEventArgs = this.CreateCommandEventArgs("ReloadData", data);
                    this.FireModelPropertyChanged(this, commandEventArgs);
                }
            }
            catch (Exception ex)
            {
                // Any failure is rethrown with the message prefixed by "Invalid Input Data.";
                // HandleCommandEvent then passes it to the Messages library.
                throw new Exception("Invalid Input Data.\n" + ex.Message);
            }
        }

        #endregion Private Methods

        #endregion Methods
    }
}
