/*
 * Backs a variable-frequency-drive dialog for the CRAC stored under "SelectedCRAC", tracking the
 * unit shown for pressure, temperature and flow in private enums. Load fetches the CRAC, and
 * populateData sends its stored set point and flow in the preferred units. When the user changes a
 * unit, the handler converts the value from the previously recorded unit to the new one and sends
 * it back as a reload command. "UpdateData" converts the shown values to Pa or K and m3/s and
 * writes a new drive item to the CRAC. The unit fields are state shared across these handlers, so
 * each conversion depends on the unit recorded by the command before it.
 */
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Models;
using System;
using System.Collections.Generic;
using System.Drawing;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Base;
using Welvoro.Comm.Graphics;
using System.Windows.Forms;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.CoolSim;
using Welvoro.CoolSim.Forms;
using System.Linq;

using Welvoro.CoolSim.Forms.Controllers;

namespace Welvoro.CoolSim.Forms.Models
{
    public class VFDEditorModelMain : ModelBase
    {
        #region ENUMS

        /// <summary>
        /// Each unit enum maps one-to-one to a unit string through the get...Enum and get...String
        /// pairs below; unknown strings map to K, PA or M3_S.
        /// </summary>
        private enum TemperatureUnit { K, R, F, C }

        private enum PressureUnit { PA, MMHG, INH2O, LBF_IN2, LBF_FT2 }

        private enum FlowRateUnit { CFM, M3_S }

        /// <summary>
        /// Its spellings go to the dialog in upper case through getTriggerCriteriaString.
        /// </summary>
        private enum TriggerCriteria { MIN, MAX, AVG, RMS }

        #endregion

        #region CONSTRUCTOR

        private class UseWaitingCursor : StandardFormViewSpec
        {
            public void StopWaiting(ICommContext context)
            {
                fireEndLongOperationEvent(context);
            }
        }
        public VFDEditorModelMain(ICommContext context)
            : base(context)
        {
            // Ends the long-operation cursor once the model is built, before Load runs.
            new UseWaitingCursor().StopWaiting(context);
        }
        #endregion

        #region PROPERTIES

        private Crac m_crac;
        /// <summary>
        /// The family the dialog currently shows; set from the CRAC and then by UpdateSensorType,
        /// it chooses which unit field and quantity each conversion uses.
        /// </summary>
        private SensorType m_sensorType;
        /// <summary>
        /// The unit the temperature field is currently shown in; conversions to and from K start or
        /// end here.
        /// </summary>
        private TemperatureUnit m_tunit;
        /// <summary>
        /// The unit the pressure field is currently shown in; conversions to and from Pa start or
        /// end here.
        /// </summary>
        private PressureUnit m_punit;
        /// <summary>
        /// Flow is stored in m3/s, which is why the unit field starts there; updateFlowrateUnits
        /// converts from it.
        /// </summary>
        private FlowRateUnit m_funit = FlowRateUnit.M3_S;
        private TriggerCriteria m_trigCriteria;
        /// <summary>
        /// The unit in force before the latest change of that family, used as the source unit on
        /// reload; before any change these hold their enum defaults, K and PA.
        /// </summary>
        private TemperatureUnit m_lastTUnit;
        private PressureUnit m_lastPUnit;
        /// <summary>
        /// The values the dialog opens with, in the shown units; both stay 0 unless the airflow
        /// method is the VFD data generator.
        /// </summary>
        private double m_tempPressVal;
        private double m_flowrateVal;
        #endregion

        #region IMPLEMENTATIONS

        /// <summary>
        /// Main Edit Menu--handle any action that may occur in the form.    
        /// </summary>
        /// <param name="sender"></param>
        /// <returns></returns>
        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            // Exceptions from any handler, including the wrapped one from updateData, end up in
            // the message library; unknown command names do nothing.
            try
            {
                switch (args.CommandName)
                {
                    case "UpdateSensorType":                            //Occurs when User changes the Sensor Type in the dialog
                        updateSensorType(args.Data);

                        break;

                    case "UpdateTriggerCriteria":                       //Occurs when user changes the Trigger Criteria
                        updateTriggerCriteria(args.Data);

                        break;

                    case "UpdateTemperatureAndPressureUnits":           //Occurs when user changes the Temperature and Pressure Units
                        updateTemperatureAndPressureUnits(args.Data);

                        break;

                    case "UpdateFlowrateUnits":                         //Occurs when user changes the Flowrate Units
                        updateFlowrateUnits(args.Data);

                        break;

                    case "UpdateData":                                  //Occurs when user clicks on Update CRAC button
                        updateData(args.Data);

                        break;

                    case "RestoreData":                                 //Occurs when user clicks on Default button
                        restoreData();

                        break;

                }
            }
            catch (Exception ex)
            {
                ((MessageLibrary)CoolSimApplication["Messages"]).AddException(ex, Context);
            }
        }

        /// <summary>
        /// Load the Data into Controller from the existing Model.
        /// </summary>
        public override void Load()
        {
            object obj = Context.GetDataItem("SelectedCRAC");
            //checks if obj is an instance of the Crac class
            if (obj is Crac) { m_crac = obj as Crac; }
            // Throws when the item is missing, or not a Crac and no earlier Load set m_crac.
            if (m_crac == null) { throw new Exception("Invalid Input Data"); }
            populateData();
        }

        #endregion

        #region METHODS

        /// <summary>
        /// Initaites the Dialog and its controls.
        /// </summary>
        private void populateData()
        {
            try
            {
                // Reset so that a CRAC not using the VFD generator opens with zeros.
                m_tempPressVal = 0;
                m_flowrateVal = 0;

                //Set Pressure unit.
                m_punit = PressureUnit.PA;
                string pUnitVal = CoolSimApplication.GetPreferredUnitsForQuantity("Pressure", Context);
                // The get...Enum mappings fall back to PA, K and M3_S when the preference is empty
                // or not in their list.
                m_punit = getPressureUnitEnum(pUnitVal);

                //Set Temperature unit.
                m_tunit = TemperatureUnit.K;
                string tUnitVal = CoolSimApplication.GetPreferredUnitsForQuantity("Temperature", Context);
                m_tunit = getTemperatureUnitEnum(tUnitVal);

                //Set FlowRate unit.
                m_funit = FlowRateUnit.M3_S;
                string fUnitVal = CoolSimApplication.GetPreferredUnitsForQuantity("VolumeFlowRate", Context);
                m_funit = getFlowRateUnitEnum(fUnitVal);

                //Set Sensor Type.
                m_sensorType = m_crac.SensorsType;

                //Set Temperature and Pressure data if exists.
                if (m_crac.AirFlowSpecificationMethod.Value == (int)AirFlowSpecification.VFDDataGenerator)
                {
                    if (m_sensorType == SensorType.PressureType)
                    {
                        // The set point is rounded to 3 decimals in the shown unit; the flow is
                        // sent unrounded.
                        m_tempPressVal = Math.Round(m_crac.VariableFrequencyDriveDataItem.PreTempUnit.GetValueInUnits(pUnitVal), 3);
                        m_flowrateVal = m_crac.VariableFrequencyDriveDataItem.FlowRate.GetValueInUnits(fUnitVal);
                    }
                    if (m_sensorType == SensorType.TemperatureType)
                    {
                        m_tempPressVal = Math.Round(m_crac.VariableFrequencyDriveDataItem.PreTempUnit.GetValueInUnits(tUnitVal), 3);
                        m_flowrateVal = m_crac.VariableFrequencyDriveDataItem.FlowRate.GetValueInUnits(fUnitVal);
                    }
                }

                // Unit names go out as single strings, not lists; the numbers are raw doubles in
                // those units.
                Dictionary<string, object> data = new Dictionary<string, object> 
                { 
                    {"TemperatureAndPressureData", m_tempPressVal},
                    {"FlowrateData", m_flowrateVal},
                    {"SensorType", getSensorTypeString(m_sensorType)},
                    {"TriggerCriteria", getTriggerCriteriaString(m_trigCriteria)},
                    {"PressureUnits", getPressureUnitString(m_punit)},
                    {"TemperatureUnits", getTemperatureUnitString(m_tunit)},
                    {"FlowrateUnits", getFlowRateUnitString(m_funit)}
                };

                CommandEventArgs command = CreateCommandEventArgs("UpdateAndShowDialog", data);
                FireModelPropertyChanged(this, command);
            }
            catch (Exception ex)
            {
                // Only the inner message survives, prefixed so the caller of Load can tell which
                // dialog failed.
                throw new Exception("Error initiating CRAC Variable Frequency Drive" + "\n" + ex.Message);
            }
        }

        private void updateSensorType(Dictionary<string, object> data)
        {
            // Nothing happens unless SensorType is present and is a string.
            if (data.ContainsKey("SensorType") && data["SensorType"] is string)
            {
                string sensorType = Convert.ToString(data["SensorType"]);

                // Names other than "Temperature" become pressure, so one of the two branches below
                // always runs and unitsArr is never left null.
                m_sensorType = getSensorTypeEnum(sensorType);

                string[] unitsArr = null;
                string unitType = null;

                if (m_sensorType == SensorType.PressureType)
                {
                    unitsArr = new string[]{ "Pa", "mmHg", "in H2O", "lbf/in2", "lbf/ft2"};
                    unitType = "Set Point Pressure :";
                }
                if (m_sensorType == SensorType.TemperatureType)
                {
                    unitsArr = new string[]{ "K", "R", "F", "C" };
                    unitType = "Set Point Temperature :";
                }

                // Replaces the incoming dictionary, so only these three entries reach the view in
                // ManageUnits.
                data = new Dictionary<string, object>
                        {
                            {"Units", unitsArr},
                            {"UnitType", unitType},
                            {"SensorType", getSensorTypeString(m_sensorType)}

                        };
                CommandEventArgs command = CreateCommandEventArgs("ManageUnits", data);
                FireModelPropertyChanged(this, command);
            }
        }

        private void updateTriggerCriteria(Dictionary<string, object> dictionary)
        {
        }

        /// <summary>
        /// The new unit string is applied to whichever family m_sensorType names, and the old unit
        /// is saved first so the reload converts from it.
        /// </summary>
        private void updateTemperatureAndPressureUnits(Dictionary<string, object> data)
        {
            if (data.ContainsKey("TemperatureAndPressureUnits") && data["TemperatureAndPressureUnits"] is string)
            {
                string tempPressString = Convert.ToString(data["TemperatureAndPressureUnits"]);

                if (m_sensorType == SensorType.PressureType)
                {
                    m_lastPUnit = m_punit;
                    m_punit = getPressureUnitEnum(tempPressString); 
                }
                else if (m_sensorType == SensorType.TemperatureType)
                {
                    m_lastTUnit = m_tunit;
                    m_tunit = getTemperatureUnitEnum(tempPressString);
                }

                //Reload Temp Press Data under New Units.
                updateTemperatureAndPressureData(data);
            }   
        }

        private void updateTemperatureAndPressureData(Dictionary<string, object> data)
        {
            // Any failure here, such as a missing or non-numeric TemperatureAndPressureData, is
            // swallowed, and no ReloadTempAndPressureData is sent.
            try
            {
                if (m_sensorType == SensorType.PressureType)
                {
                    // The value arrives in the previous unit and is converted to the new one; if
                    // the unit did not change, source and target are the same unit.
                    double val = GetDisplayStringForUnits(Convert.ToDouble(data["TemperatureAndPressureData"]), "Pressure", getPressureUnitString(m_lastPUnit), getPressureUnitString(m_punit));
                    // Adds to the view's own dictionary, so if that dictionary already holds
                    // TempPressData, Add throws and the reload is dropped silently.
                    data.Add("TempPressData", val);
                }
                else if (m_sensorType == SensorType.TemperatureType)
                {
                    double val = GetDisplayStringForUnits(Convert.ToDouble(data["TemperatureAndPressureData"]), "Temperature", getTemperatureUnitString(m_lastTUnit), getTemperatureUnitString(m_tunit));
                    data.Add("TempPressData", val);
                }
                CommandEventArgs command = CreateCommandEventArgs("ReloadTempAndPressureData", data);
                FireModelPropertyChanged(this, command);
            }
            catch 
            {
            }
        }

        private void updateFlowrateUnits(Dictionary<string, object> data)
        {
            // Needs both the new unit as a string and the current value as a double; otherwise
            // nothing is sent.
            if (data.ContainsKey("FlowrateUnits") && data["FlowrateUnits"] is string &&
                data.ContainsKey("FlowrateData") && data["FlowrateData"] is double)
            {
                double oldFlowrateData = (double)data["FlowrateData"];
                string flowrateUnitString = Convert.ToString(data["FlowrateUnits"]);

                // Rounded to 3 decimals before converting from the unit shown until now, e.g.
                // 1.23456 becomes 1.235 first.
                double val = GetDisplayStringForUnits(Math.Round(oldFlowrateData, 3), "VolumeFlowRate",
                                                      getFlowRateUnitString(m_funit), flowrateUnitString);
                // Added to the view's dictionary; an existing FRData entry makes Add throw, and
                // HandleCommandEvent logs the exception without changing m_funit.
                data.Add("FRData", val);

                // The next unit change converts from this one, and updateData reads the flow in
                // the unit now shown.
                m_funit = getFlowRateUnitEnum(flowrateUnitString);

                CommandEventArgs command = CreateCommandEventArgs("ReloadFlowRateData", data);
                FireModelPropertyChanged(this, command);
            }
        }

        private void updateData(Dictionary<string, object> data)
        {
            try
            {
                // If either value is missing or not a double, the CRAC is left unchanged.
                if (data.ContainsKey("TemperatureAndPressureData") && data["TemperatureAndPressureData"] is double &&
                    data.ContainsKey("FlowrateData") && data["FlowrateData"] is double)
                {
                    double tempOrPressData = (double)data["TemperatureAndPressureData"];
                    double flowrateData = (double)data["FlowrateData"];

                    data = new Dictionary<string, object>();

                    VariableFrequencyDriveDataItem vfdData = new VariableFrequencyDriveDataItem();

                    if (m_sensorType == SensorType.PressureType)
                    {
                        // The set point is rounded to 3 decimals in the shown unit before being
                        // converted to Pa; the flow is converted to m3/s unrounded.
                        double tempPressData = GetDisplayStringForUnits(Math.Round(tempOrPressData, 3), "Pressure", getPressureUnitString(m_punit), getPressureUnitString(PressureUnit.PA));
                        double frData = GetDisplayStringForUnits(flowrateData, "VolumeFlowRate", getFlowRateUnitString(m_funit), getFlowRateUnitString(FlowRateUnit.M3_S));

                        vfdData.PreTempUnit.Value = tempPressData;
                        vfdData.FlowRate.Value = frData;

                        // A fresh drive item replaces the CRAC's existing one, and the sensor type
                        // is written with it so the two agree.
                        m_crac.VariableFrequencyDriveDataItem = vfdData;
                        m_crac.SensorsType = m_sensorType;

                        data.Add("TempPressData", tempPressData);
                        data.Add("FlowrateData", frData);
                    }
                    else if (m_sensorType == SensorType.TemperatureType)
                    {
                        // Same as the pressure branch, with K as the stored unit.
                        double tempPressData = GetDisplayStringForUnits(Math.Round(tempOrPressData, 3), "Temperature", getTemperatureUnitString(m_tunit), getTemperatureUnitString(TemperatureUnit.K));
                        double frData = GetDisplayStringForUnits(flowrateData, "VolumeFlowRate", getFlowRateUnitString(m_funit), getFlowRateUnitString(FlowRateUnit.M3_S));

                        vfdData.PreTempUnit.Value = tempPressData;
                        vfdData.FlowRate.Value = frData;

                        m_crac.VariableFrequencyDriveDataItem = vfdData;
                        m_crac.SensorsType = m_sensorType;

                        data.Add("TempPressData", tempPressData);
                        data.Add("FlowrateData", frData);
                    }
                }
            }
            catch(Exception ex)
            {
                // The wrapped exception reaches HandleCommandEvent's catch and is logged there
                // with this prefix.
                throw new Exception("Invalid Input Data." + "\n" + ex.Message);
            }
        }

        private TemperatureUnit getTemperatureUnitEnum(string unitString)
        {
            // Exact, case-sensitive match; anything else, including null, gives K.
            switch (unitString)
            {
                case "K": return TemperatureUnit.K;
                case "R": return TemperatureUnit.R;
                case "F": return TemperatureUnit.F;
                case "C": return TemperatureUnit.C;
                default: return TemperatureUnit.K;
            }
        }

        private string getTemperatureUnitString(TemperatureUnit unit)
        {
            // The default arm is reached only by a value outside the enum.
            switch (unit)
            {
                case TemperatureUnit.K: return "K";
                case TemperatureUnit.R: return "R";
                case TemperatureUnit.F: return "F";
                case TemperatureUnit.C: return "C";
                default: return "";
            }
        }

        private PressureUnit getPressureUnitEnum(string unitString)
        {
            // Exact, case-sensitive match; anything else, including null, gives PA.
            switch(unitString)
            {
                case "Pa": return PressureUnit.PA;
                case "mmHg": return PressureUnit.MMHG;
                case "in H2O": return PressureUnit.INH2O;
                case "lbf/in2": return PressureUnit.LBF_IN2;
                case "lbf/ft2": return PressureUnit.LBF_FT2;
                default: return PressureUnit.PA;
            }
        }

        private string getPressureUnitString(PressureUnit unit)
        {
            switch (unit)
            {
                case PressureUnit.PA: return "Pa";
                case PressureUnit.MMHG: return "mmHg";
                case PressureUnit.INH2O: return "in H2O";
                case PressureUnit.LBF_IN2: return "lbf/in2";
                case PressureUnit.LBF_FT2: return "lbf/ft2";
                default: return "";
            }
        }

        private FlowRateUnit getFlowRateUnitEnum(string unitString)
        {
            // Anything other than "cfm", including null, gives M3_S.
            switch (unitString)
            {
                case "cfm": return FlowRateUnit.CFM;
                case "m3/s": return FlowRateUnit.M3_S;
                default: return FlowRateUnit.M3_S;
            }
        }

        private string getFlowRateUnitString(FlowRateUnit unit)
        {
            switch (unit)
            {
                case FlowRateUnit.CFM: return "cfm";
                case FlowRateUnit.M3_S: return "m3/s";
                default: return "";
            }
        }

        private SensorType getSensorTypeEnum(string typeString)
        {
            // Unrecognised names default to pressure, as updateSensorType relies on.
            if (typeString == "Pressure") { return SensorType.PressureType; }
            if (typeString == "Temperature") { return SensorType.TemperatureType; }
            return SensorType.PressureType; //default
        }

        private string getSensorTypeString(SensorType type)
        {
            // Returns an empty string for any value outside the two families.
            if (type == SensorType.TemperatureType) { return "Temperature"; }
            if (type == SensorType.PressureType) { return "Pressure"; }
            return "";
        }

        private string getTriggerCriteriaString(TriggerCriteria trigger)
        {
            // Of these spellings, only "RMS" is read back correctly by
            // VFDEditorModel.TriggerFromString; the other three would become Avg there.
            switch (trigger)
            {
                case TriggerCriteria.MIN: return "MIN";
                case TriggerCriteria.MAX: return "MAX";
                case TriggerCriteria.AVG: return "AVG";
                case TriggerCriteria.RMS: return "RMS";
                default: return "";
            }
        }

        private void restoreData()
        {
        }
        #endregion
    }
}
