using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using Microsoft.CSharp.RuntimeBinder;
using Binder = Microsoft.CSharp.RuntimeBinder.Binder;
using System.Linq.Expressions;
using System.Reflection;
using System.Runtime.CompilerServices;
using Welvoro.Comm;
using Welvoro.Comm.Gui;
using Welvoro.CoolSimRSFLib;
using Welvoro.RSFLib;
using Welvoro.Graphics;

namespace Welvoro.CoolSim.Scripts
{
    public partial class SupplementalCoolerEditorApply : CompiledScriptEntry
    {
        /// <summary>
        /// Kept public and parameterless; the script is registered by the attribute's string, so
        /// renaming this class leaves the registered name unchanged.
        /// </summary>
        public SupplementalCoolerEditorApply()
        {
            // default constructor
        }

        /// <summary>
        /// Writes the editor's values back to the cooler row: size and centre from the start and
        /// end points, the cooler count, on/off state, make and model, fans, the specification
        /// method and thermal values, and the performance rows; then repairs when asked and
        /// refreshes the editor from the edited copy.
        /// </summary>
        public override void DoWork(ICommContext context)
        {
            dynamic target = context.GetObject("Target");
            IGuiSetupAid ga = target.GetGuiAid();
            dynamic cooler = ga.GetFrontCopy(context);
            if (!CommFactory.IsOfType(cooler.GetType(), "SupplementalCooler"))
                return;

            EditorSnap.Apply(ga, cooler, context);

            EditorAid.PlaceFromStartAndSize(ga, context);

            // A new cooler is a copy of the last one; the repair lays the row out again.
            int count = (int)EditorAid.Temp(ga, "NumberOfSupCools", context).Value;
            if (count >= 1 && count != cooler.Coolers.Count && cooler.Coolers.Count > 0)
            {
                while (cooler.Coolers.Count < count)
                {
                    dynamic last = cooler.Coolers[cooler.Coolers.Count - 1];
                    cooler.Coolers.Add(last.Duplicate(last.Name));
                }
                while (cooler.Coolers.Count > count)
                    cooler.Coolers.Remove(cooler.Coolers[cooler.Coolers.Count - 1]);
                EditorAid.Temp(ga, "DoRepair", context).Value = true;
            }

            // "SupCool Off" stops fan and coil, "Fan Only" runs the fan alone, "SupCool On" runs both.
            if (Py.Truth(EditorAid.Temp(ga, "Local Coil Off", context).Value))
            {
                cooler.FanOn.Value = false;
                cooler.CoilOn.Value = false;
            }
            else if (Py.Truth(EditorAid.Temp(ga, "Local Fan On", context).Value))
            {
                cooler.FanOn.Value = true;
                cooler.CoilOn.Value = false;
            }
            else if (Py.Truth(EditorAid.Temp(ga, "Local Coil On", context).Value))
            {
                cooler.FanOn.Value = true;
                cooler.CoilOn.Value = true;
            }

            cooler.Make.Value = Py.Str(EditorAid.Temp(ga, "MakerName", context).Value);
            cooler.Model.Value = Py.Str(EditorAid.Temp(ga, "ModelName", context).Value);
            int frequency = Array.IndexOf(new[] { "50 Hz", "60 Hz" }, Py.Str(EditorAid.Temp(ga, "RatedFrequency", context).Value));
            if (frequency >= 0)
                cooler.Frequency.Value = frequency;
            cooler.NumFans.Value = (int)EditorAid.Temp(ga, "NumberOfFans", context).Value;
            cooler.TempDrop.Value = EditorAid.Temp(ga, "Temperature Drop", context).Value;
            cooler.SupplyTemp.Value = EditorAid.Temp(ga, "Supply Temperature", context).Value;
            cooler.CoolingCapacity.Value = EditorAid.Temp(ga, "Cooling Capacity", context).Value;
            // The Performance page's thermostat and flow fields show "Thermostat Temperature" and
            // "Flow Rate" again, so they are written back only when they were the ones edited.
            dynamic changed = context.GetObject("ViewThatChanged");
            string changedName = changed != null ? changed.Name : "";
            if (changedName == "ThermostatSetting")
                cooler.ThermostatTemperature.Value = EditorAid.Temp(ga, "ThermostatSetting", context).Value;
            if (changedName == "PerformanceFlow")
                cooler.FlowRate.Value = EditorAid.Temp(ga, "PerformanceFlow", context).Value;
            int method = Array.IndexOf(SupplementalCoolerEditorRefresh.CoolingMethods, Py.Str(EditorAid.Temp(ga, "Cooling Method Choice", context).Value));
            if (method >= 0)
                cooler.SpecificationMethod.Value = method;

            int points = (int)EditorAid.Temp(ga, "NumberOfPerformanceDataPoints", context).Value;
            int existing = cooler.Performance.GetNumDataPoints();
            if (existing > points)
                cooler.Performance.TrimPerformanceDataItems(points);
            else if (existing < points)
                cooler.Performance.ExpandPerformanceDataItems(points);
            for (int i = 0; i < points; i++)
            {
                if (!ga.HasTemp("PerformanceReturnTemperature_" + Py.Str(i), context))
                    break;
                dynamic item = cooler.Performance.GetItem(i);
                item.Data0.Value = EditorAid.Temp(ga, "PerformanceReturnTemperature_" + Py.Str(i), context).Value;
                if (item.Data1 != null)
                    item.Data1.Value = EditorAid.Temp(ga, "PerformanceData_" + Py.Str(i), context).Value;
            }

            if (Py.Truth(EditorAid.Temp(ga, "DoRepair", context).Value) || Py.Truth(EditorAid.Temp(ga, "DoFullRepair", context).Value))
            {
                // The flags are cleared before the repair runs.
                EditorAid.Temp(ga, "DoRepair", context).Value = false;
                EditorAid.Temp(ga, "DoFullRepair", context).Value = false;
                cooler.Repair(new Dictionary<string, dynamic>(), context);
            }
            EditorAid.Temp(ga, "RefreshAll", context).Value = false;
            ga.ScriptRequestsRefresh = false;
            ga.ScriptRequestsRefreshFromCopy = true;
        }
    }
}
