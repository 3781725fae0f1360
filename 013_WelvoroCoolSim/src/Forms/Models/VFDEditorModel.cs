/*
 * Backs the variable-frequency-drive editor for the CRAC stored under "SelectedCRAC". Load fetches
 * the CRAC, and populateData sends the dialog the CRAC's name, sensor family, resolved sensor
 * names, trigger and unit lists. It also sends the set point and flow in the user's preferred
 * units, plus a conversion delegate the view can call itself. The view replies with
 * "UpdateTriggerCriteria", which only changes the pending trigger, or with "UpdateData".
 * "UpdateData" converts the values back to Pa or K and m3/s, writes a new drive item and the
 * trigger to the CRAC, then answers "Saved". Exceptions raised while handling a command go to the
 * application's message library.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Singletons;
using Welvoro.CoolSim;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSim.Forms.Controllers;

namespace Welvoro.CoolSim.Forms.Models
{
    public class VFDEditorModel : ModelBase
    {
        /// <summary>
        /// In Pa and K, since populateData passes them with "Pa" and "K" as the source unit; each
        /// fills the field of the family the sensor type does not use.
        /// </summary>
        public const double DefaultPressure = 7.473;
        public const double DefaultTemperature = 297.038889;

        /// <summary>
        /// Each list starts with the unit the values are stored in (Pa, K, m3/s), and preferred
        /// falls back to that first entry.
        /// </summary>
        private static readonly string[] s_pressureUnits = { "Pa", "mmHg", "in H2O", "lbf/in2", "lbf/ft2" };
        private static readonly string[] s_temperatureUnits = { "K", "R", "F", "C" };
        private static readonly string[] s_flowUnits = { "m3/s", "cfm" };

        /// <summary>Ends the long-operation cursor.</summary>
        private class UseWaitingCursor : StandardFormViewSpec
        {
            public void StopWaiting(ICommContext context)
            {
                fireEndLongOperationEvent(context);
            }
        }

        /// <summary>
        /// Set by Load; every other method dereferences it, so Load must run before any command is
        /// handled.
        /// </summary>
        private Crac m_crac;
        /// <summary>
        /// The pending trigger: copied from the CRAC in populateData and written back only by
        /// updateData, so a trigger change that is never saved leaves the CRAC untouched.
        /// </summary>
        private TriggerCriteria m_trigCriteria;

        /// <summary>
        /// The preferred unit for a quantity, offered first when it is not among the listed ones
        /// but can be converted to them; otherwise the first listed unit.
        /// </summary>
        private string preferred(string quantity, string[] offered, out string[] units)
        {
            units = offered;
            string preferredUnit = CoolSimApplication.GetPreferredUnitsForQuantity(quantity, Context);
            // With no preference set, the first listed unit is returned and the list is left as
            // offered.
            if (string.IsNullOrEmpty(preferredUnit)) { return offered[0]; }
            if (Array.IndexOf(offered, preferredUnit) >= 0) { return preferredUnit; }
            // A trial conversion of 1 between the preferred unit and offered[0] tests whether the
            // unit can be offered; if UnitsManager throws, the first listed unit is used instead.
            try { UnitsManager.Instance.ConvertDouble(1d, quantity, preferredUnit, offered[0]); }
            catch { return offered[0]; }
            // Example: a convertible preferred pressure unit "bar" yields units of length 6, {
            // "bar", "Pa", "mmHg", "in H2O", "lbf/in2", "lbf/ft2" }, and returns "bar".
            units = new string[offered.Length + 1];
            units[0] = preferredUnit; offered.CopyTo(units, 1);
            return preferredUnit;
        }

        private void updateData(Dictionary<string, object> data)
        {
            // All five entries must be present with these exact types; if any is missing or
            // mistyped, nothing is stored and no "Saved" is sent.
            if (data.TryGetValue("SensorType", out object sensorObj) && sensorObj is string sensor &&
                data.TryGetValue("SetPoint", out object setPointObj) && setPointObj is double value &&
                data.TryGetValue("SetPointUnit", out object setPointUnitObj) && setPointUnitObj is string setPointUnitString &&
                data.TryGetValue("Flowrate", out object flowrateObj) && flowrateObj is double flowrateValue &&
                data.TryGetValue("FlowrateUnit", out object flowrateUnitObj) && flowrateUnitObj is string flowrateUnitString)
            {
                // The values are stored in Pa or K and m³/s.
                bool pressure = sensor == "Pressure";
                // Any sensor name other than "Pressure" is treated as temperature; the value is
                // passed with the shown unit as source and Pa or K as target.
                double setPoint = GetDisplayStringForUnits(value, pressure ? "Pressure" : "Temperature",
                                                           setPointUnitString, pressure ? "Pa" : "K");
                double flowRate = GetDisplayStringForUnits(flowrateValue, "VolumeFlowRate",
                                                           flowrateUnitString, "m3/s");
                // With VFDInitialised false, the next populateData takes the flow from the drive
                // item; both flow fields receive the same value here anyway.
                m_crac.VFDInitialised = false;
                // A new drive item replaces the CRAC's existing one rather than being edited in
                // place.
                VariableFrequencyDriveDataItem vfd = new VariableFrequencyDriveDataItem();
                vfd.PreTempUnit.Value = setPoint;
                vfd.FlowRate.Value = flowRate;
                m_crac.VariableFrequencyDriveDataItem = vfd;
                m_crac.SensorsType = pressure ? SensorType.PressureType : SensorType.TemperatureType;
                // The only place the trigger chosen through UpdateTriggerCriteria reaches the
                // CRAC.
                m_crac.TrigCriteria = m_trigCriteria;
                m_crac.FlowRate.Value = flowRate;
                FireModelPropertyChanged(this, CreateCommandEventArgs("Saved", new Dictionary<string, object>()));
            }
        }

        /// <summary>
        /// The persisted spelling, read back into the solver's enum by <see cref="TriggerFromString"/>.
        /// </summary>
        public static string TriggerToString(TriggerCriteria trigger)
        {
            switch (trigger)
            {
                case TriggerCriteria.Min: return "Min";
                case TriggerCriteria.Max: return "Max";
                case TriggerCriteria.Avg: return "Avg";
                case TriggerCriteria.Rms: return "RMS";
                // Any other value yields an empty string, which TriggerFromString reads back as
                // Avg.
                default:                  return "";
            }
        }

        /// <summary>
        /// Matching is exact and case-sensitive, so "MAX", "avg", an empty string or null all give
        /// Avg.
        /// </summary>
        public static TriggerCriteria TriggerFromString(string trigger)
        {
            switch (trigger)
            {
                case "RMS": return TriggerCriteria.Rms;
                case "Min": return TriggerCriteria.Min;
                case "Max": return TriggerCriteria.Max;
                default:    return TriggerCriteria.Avg;
            }
        }

        /// <summary>
        /// Set by whoever creates the model, before Load; it is passed to the dialog unchanged and
        /// read nowhere else here.
        /// </summary>
        public bool TurningOn { get; set; }

        public VFDEditorModel(ICommContext context) : base(context)
        {
            // Ends the long-operation cursor as soon as the model is built, before Load runs.
            new UseWaitingCursor().StopWaiting(context);
        }

        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            try
            {
                // Command names not listed here are ignored.
                switch (args.CommandName)
                {
                    case "UpdateTriggerCriteria":
                        // A missing or non-string value leaves the pending trigger as it was.
                        if (args.Data.TryGetValue("TriggerCriteria", out object trigObj) &&
                            trigObj is string trigString)
                        {
                            m_trigCriteria = TriggerFromString(trigString);
                        }
                        break;
                    case "UpdateData":
                        updateData(args.Data);
                        break;
                }
            }
            catch (Exception ex)
            {
                ((MessageLibrary)CoolSimApplication["Messages"]).AddException(ex, Context);
            }
        }

        public override void Load()
        {
            m_crac = Context.GetDataItem("SelectedCRAC") as Crac;
            // A missing item, or one that is not a Crac, stops the dialog from opening with an
            // exception.
            if (m_crac == null) { throw new Exception("Invalid Input Data"); }
            populateData();
        }

        private void populateData()
        {
            m_trigCriteria = m_crac.TrigCriteria;
            VariableFrequencyDriveDataItem item = m_crac.VariableFrequencyDriveDataItem;
            bool pressureSensor = m_crac.SensorsType == SensorType.PressureType;
            string pUnit = preferred("Pressure", s_pressureUnits, out string[] pUnits);
            string tUnit = preferred("Temperature", s_temperatureUnits, out string[] tUnits);
            string fUnit = preferred("VolumeFlowRate", s_flowUnits, out string[] fUnits);
            // One stored value in Pa or K; only the active family's field shows it, and the other
            // shows its default.
            double setPoint = item.PreTempUnit.Value;
            // Once VFDInitialised is set, the CRAC's own flow wins over the drive item's flow.
            double flow = m_crac.VFDInitialised ? m_crac.FlowRate.Value : item.FlowRate.Value;

            // Sensors whose GUID no longer resolves are left out.
            List<string> sensorNames = new List<string>();
            foreach (StringComm sensor in m_crac.AttachedSensorsGUID)
            {
                // A GUID that finds nothing, or finds a non-Sensor object, is skipped by the type
                // test.
                if (Context.CurrentDocument.FindObject<IGeometryComm>(sensor.Value, Context) is Sensor found)
                {
                    sensorNames.Add(found.Name);
                }
            }

            // Every set point and flow goes out already converted from the stored unit to the
            // preferred one.
            Dictionary<string, object> data = new Dictionary<string, object>
            {
                { "CracName", m_crac.Name },
                { "TurningOn", TurningOn },
                { "AirflowName", m_crac.AirFlowSpecificationMethod.Value == (int)AirFlowSpecification.FanCurveGenerator ? "Fan Curve Data" : "Constant" },
                { "SensorType", pressureSensor ? "Pressure" : "Temperature" },
                { "SensorNames", sensorNames },
                { "TriggerCriteria", TriggerToString(m_trigCriteria) },
                { "PressureUnits", pUnits },
                { "PressureUnit", pUnit },
                { "PressureSetPoint", GetDisplayStringForUnits(pressureSensor ? setPoint : DefaultPressure, "Pressure", "Pa", pUnit) },
                { "TemperatureUnits", tUnits },
                { "TemperatureUnit", tUnit },
                { "TemperatureSetPoint", GetDisplayStringForUnits(pressureSensor ? DefaultTemperature : setPoint, "Temperature", "K", tUnit) },
                { "FlowrateUnits", fUnits },
                { "FlowrateUnit", fUnit },
                { "Flowrate", GetDisplayStringForUnits(flow, "VolumeFlowRate", "m3/s", fUnit) },
                { "Convert", (Func<double, string, string, string, double>)GetDisplayStringForUnits }
            };
            // The dialog is shown only after every value above has been computed.
            FireModelPropertyChanged(this, CreateCommandEventArgs("UpdateAndShowDialog", data));
        }
    }
}
