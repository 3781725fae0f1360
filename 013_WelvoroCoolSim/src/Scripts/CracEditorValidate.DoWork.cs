using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Scripts
{
    public partial class CracEditorValidate : CompiledScriptEntry
    {
        /// <summary>
        /// Public parameterless constructor for the entry loaded by its registered name.
        /// </summary>
        public CracEditorValidate()
        {
        }

        /// <summary>
        /// Checks the value the user just changed in a CRAC editor: a negative flow, capacity or
        /// temperature drop becomes zero; a changed count or end point asks the apply step for a
        /// refresh or repair, and the flow buttons act on the edited copy.
        /// </summary>
        public override void DoWork(ICommContext context)
        {
            dynamic target = context.GetObject("Target");
            IGuiSetupAid guiAid = target.GetGuiAid();
            dynamic crac = guiAid.GetFrontCopy(context);
            dynamic viewThatChanged = context.GetObject("ViewThatChanged");
            if (viewThatChanged == null || !CommFactory.IsOfType(crac.GetType(), "Crac"))
                return;

            string name = viewThatChanged.Name;
            if (name == "Flow Rate" || name == "Cooling Capacity" || name == "Temperature Drop")
            {
                dynamic data = EditorAid.Data(guiAid, name, context);
                if (data.Value < 0)
                {
                    data.Value = 0.0;
                    viewThatChanged.RefreshValues(context, true);
                }
            }
            else if (name == "Cooling Capacity Copy")
            {
                dynamic copy = EditorAid.Temp(guiAid, "Cooling Capacity Copy", context);
                if (copy.Value < 0)
                    copy.Value = 0.0;
                EditorAid.Data(guiAid, "Cooling Capacity", context).Value = copy.Value;
                // The Thermal tab's field shows it too, or the old value it shows is applied over it.
                guiAid.GetCachedViewSpec("Cooling Capacity", context).RefreshValues(context, true);
            }
            else if (name == "NumberOfSupplies" || name == "NumberOfReturns" || name == "NumberOfPerformanceDataPoints"
                || name == "Air Flow Specification" || name == "Cooling Method Choice")
            {
                EditorAid.Temp(guiAid, "RefreshAll", context).Value = true;
            }
            else if (name.StartsWith("Start Point") || name.StartsWith("End Point"))
            {
                EditorAid.Temp(guiAid, "DoRepair", context).Value = true;
            }
            else if (name == "Local Coil On" || name == "Local Coil Off" || name == "Local Fan On")
            {
                // The three status buttons act as one choice.
                foreach (string status in new[] { "Local Coil On", "Local Coil Off", "Local Fan On" })
                {
                    EditorAid.Temp(guiAid, status, context).Value = status == name;
                }
            }
            else if (name == "Flow")
            {
                EditorAid.Temp(guiAid, "ChangeDefaults", context).Value = true;
                EditorAid.Temp(guiAid, "RedoFlowDir", context).Value = true;
                EditorAid.Temp(guiAid, "DoFullRepair", context).Value = true;
            }
            else if (name == "Swap Flows Button")
            {
                crac.ReverseFlows(context);
                requestRefreshFromCopy(guiAid, context);
            }
            else if (name == "Swap Alignment Button")
            {
                crac.SwapAlignment(context);
                requestRefreshFromCopy(guiAid, context);
            }
            else if (name == "Move Flows Button")
            {
                dynamic cycle = EditorAid.Temp(guiAid, "MoveCycleNumber", context);
                cycle.Value = cycle.Value + 1;
                crac.MoveFlows((int)cycle.Value, context);
                requestRefreshFromCopy(guiAid, context);
            }
            else if (name == "Rotate Clockwise")
            {
                crac.RotateCrac(Crac.RotateDirection.Clockwise, context);
                requestRefreshFromCopy(guiAid, context);
            }
            else if (name == "Swap Flow")
            {
                if (crac.Flow == Crac.FlowType.Frontflow)
                    crac.ReverseFrontFlowDirection(context);
                else
                    crac.ReverseFlowDirection(context);
                requestRefreshFromCopy(guiAid, context);
            }
        }

        private static void requestRefreshFromCopy(IGuiSetupAid guiAid, ICommContext context)
        {
            // The change is made on the edited copy, so the editor reloads from it, and the next
            // apply is skipped as it would write the old field values over it.
            EditorAid.Temp(guiAid, "SkipNextApply", context).Value = true;
            guiAid.ScriptRequestsRefresh = false;
            guiAid.ScriptRequestsRefreshFromCopy = true;
        }
    }
}
