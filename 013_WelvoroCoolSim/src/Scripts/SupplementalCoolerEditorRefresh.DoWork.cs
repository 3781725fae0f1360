using Microsoft.VisualBasic;
using Microsoft.CSharp;
using Welvoro.RSFLib;
using Welvoro.CoolSimRSFLib;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Graphics;
using Welvoro.CoolSim;
using Welvoro.CoolSim.Scripts;


namespace Welvoro.CoolSim.Scripts
{
    public partial class SupplementalCoolerEditorRefresh : CompiledScriptEntry
    {
        /// <summary>
        /// Parameterless constructor that only chains to the CompiledScriptEntry base; any setup
        /// the refresh needs has to happen outside this constructor.
        /// </summary>
        public SupplementalCoolerEditorRefresh()
        : base()
        {
        }

        internal static readonly string[] CoolingMethods = { "Cooling Capacity", "Temperature Drop", "Performance Data", "Supply Temperature" };

        /// <summary>
        /// Shows the cooler row in the editor: start and end points from its centre and size, its
        /// cooler count, on/off state, make and model, fans, the specification method with the
        /// thermal field it uses, and the performance rows.
        /// </summary>
        public override void DoWork(Welvoro.Comm.Context.ICommContext context)
        {
            dynamic target = context.GetObject("Target");
            IGuiSetupAid ga = target.GetGuiAid();
            dynamic cooler = ga.GetFrontCopy(context);
            if (!CommFactory.IsOfType(cooler.GetType(), "SupplementalCooler"))
                return;

            string[] axes = { "X", "Y", "Z" };
            for (int i = 0; i < 3; i++)
            {
                double size = cooler.Size[i].Value;
                double start = cooler.Transform.Translation[i].Value - 0.5 * size;
                EditorAid.Temp(ga, "Start Point " + axes[i], context).Value = start;
                // The end point fields are labelled as the cooler's dimensions and hold its size.
                EditorAid.Temp(ga, "End Point " + axes[i], context).Value = size;
            }
            EditorAid.Temp(ga, "NumberOfSupCools", context).Value = cooler.Coolers.Count;

            // Exactly one of the three status buttons is set: off, fan only, or fan and coil on.
            bool fanOn = Py.Truth(cooler.FanOn.Value);
            bool coilOn = Py.Truth(cooler.CoilOn.Value);
            EditorAid.Temp(ga, "Local Coil On", context).Value = fanOn && coilOn;
            EditorAid.Temp(ga, "Local Fan On", context).Value = fanOn && !coilOn;
            EditorAid.Temp(ga, "Local Coil Off", context).Value = !fanOn;

            EditorAid.Temp(ga, "MakerName", context).Value = cooler.Make.Value;
            // The Model list is the one of the cooler's make, as a change of Make sets it.
            dynamic modelSpec = ga.GetCachedViewSpec("ModelName", context);
            modelSpec.Choices = modelSpec.ChoiceLabels = Equals(cooler.Make.Value, "Liebert-XDO") ? "XDO16,XDO20" : "XDV8,XDV10";
            EditorAid.Temp(ga, "ModelName", context).Value = cooler.Model.Value;
            // Frequency is the index of the Rated Frequency choice: 0 is 50 Hz, any other 60 Hz.
            EditorAid.Temp(ga, "RatedFrequency", context).Value = cooler.Frequency.Value == 0 ? "50 Hz" : "60 Hz";
            EditorAid.Temp(ga, "NumberOfFans", context).Value = cooler.NumFans.Value;
            EditorAid.Temp(ga, "ThermostatSetting", context).Value = cooler.ThermostatTemperature.Value;
            EditorAid.Temp(ga, "Temperature Drop", context).Value = cooler.TempDrop.Value;
            EditorAid.Temp(ga, "Supply Temperature", context).Value = cooler.SupplyTemp.Value;
            EditorAid.Temp(ga, "Cooling Capacity", context).Value = cooler.CoolingCapacity.Value;
            EditorAid.Temp(ga, "PerformanceFlow", context).Value = cooler.FlowRate.Value;

            int method = cooler.SpecificationMethod.Value;
            if (method >= 0 && method < CoolingMethods.Length)
                EditorAid.Temp(ga, "Cooling Method Choice", context).Value = CoolingMethods[method];
            EditorAid.Enable(ga, "Cooling Capacity", method == (int)Welvoro.CoolSim.Comms.SpecificationMethods.CoolingCapacity, context);
            EditorAid.Enable(ga, "Temperature Drop", method == (int)Welvoro.CoolSim.Comms.SpecificationMethods.TemperatureDrop, context);
            EditorAid.Enable(ga, "Supply Temperature", method == (int)Welvoro.CoolSim.Comms.SpecificationMethods.SupplyTemperature, context);
            dynamic performance = ga.GetContainerViewSpec("Performance", context);
            if (performance != null)
                performance.Enabled = method == (int)Welvoro.CoolSim.Comms.SpecificationMethods.PerformanceData;

            int points = cooler.Performance.GetNumDataPoints();
            EditorAid.Temp(ga, "NumberOfPerformanceDataPoints", context).Value = points;
            for (int i = 0; i < points; i++)
            {
                if (!ga.HasTemp("PerformanceReturnTemperature_" + Py.Str(i), context))
                    break;
                dynamic item = cooler.Performance.GetItem(i);
                EditorAid.Temp(ga, "PerformanceReturnTemperature_" + Py.Str(i), context).Value = item.Data0.Value;
                if (item.Data1 != null)
                    EditorAid.Temp(ga, "PerformanceData_" + Py.Str(i), context).Value = item.Data1.Value;
            }

            EditorAid.RefreshGroups(ga, context, "General", "Geometry", "Thermal Properties", "Performance", "Advanced");
        }
    }
}
