/*
 * Validates edits made in the PDU editor and keeps related fields consistent. CanRun decides
 * whether DoWork should fire. DoWork reads the Target, the view that changed and a PDU copy from
 * the context, then branches on the changed view's name. Depending on the field, it recomputes
 * Flow Rate, flips or rotates the PDU, or opens the supply or return form. Each path that gets
 * past the early exit leaves the editor's RefreshAll flag set.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.RSFLib;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Singletons;
using Welvoro.CoolSim.Forms;

namespace Welvoro.CoolSim.Scripts
{
    [CompiledScript("PDUEditorValidate")]
    public class PDUEditorValidate : CompiledScriptEntry
    {
        /// <summary>
        /// Returns true only when the RuleAction data item equals "ValidateValues" and the Target's
        /// type passes the EditorViewSpec check. Once the action fails to match, the flag
        /// short-circuits, so the type check on Target is skipped.
        /// </summary>
        public override bool CanRun(ICommContext context)
        {
            bool flag = false;
            dynamic ruleAction = context.GetDataItem("RuleAction");
            if (!Equals(ruleAction, "ValidateValues"))
            {
                flag = true;
            }
            dynamic target = context.GetObject("Target");
            if (!flag && !CommFactory.IsOfType(target.GetType(), "EditorViewSpec"))
            {
                flag = true;
            }
            return !flag;
        }

        public override void DoWork(ICommContext context)
        {
            dynamic target = context.GetObject("Target"); // Item decorated as "Target" responds to GetGuiAid call
            IGuiSetupAid guiAid = target.GetGuiAid();
            // View spec whose value was changed
            dynamic viewThatChanged = context.GetObject("ViewThatChanged");
            // Exits without setting any flags if no view changed or the copy from GetFrontCopy is
            // missing or not a PDU.
            dynamic backCopyOfPdu = guiAid.GetFrontCopy(context);
            if (viewThatChanged == null || backCopyOfPdu == null || !CommFactory.IsOfType(backCopyOfPdu.GetType(), "PDU"))
            {
                return;
            }

            dynamic viewThatChangedName = viewThatChanged.Name;
            // Values used in balance equations:
            double airDensity = ((CoolSimDoc)context.CurrentRootDocument).GetRoom().Density.Value;
            // Holds density times specific heat times PDU.TemperatureConstant, which is used only
            // as the divisor in the Heat Load branch below.
            double temperatureHeatLoadConstant = airDensity * CoolSimConstants.Instance.SpecificHeatConstanat.Value * PDU.TemperatureConstant;
            double specificHeat = CoolSimConstants.Instance.SpecificHeatConstanat.Value;
            if (Equals(viewThatChangedName, "DeltaT"))
            {
                double heatLoad = EditorAid.Data(guiAid, "Heat Load", context).GetValueInUnits("W");
                double deltaTinC = EditorAid.Data(guiAid, "DeltaT", context).GetValueInUnits("C");

                // A zero DeltaT would divide by zero in the flow formula. The field is set to
                // 0.00001, refreshed, and reread in C so the division uses what the field now
                // holds.
                if (deltaTinC == 0)
                {
                    EditorAid.Data(guiAid, "DeltaT", context).Value = 0.00001;

                    guiAid.GetCachedViewSpec("DeltaT", context).RefreshValues(context, true);
                    deltaTinC = EditorAid.Data(guiAid, "DeltaT", context).GetValueInUnits("C");
                }
                // Update flow rate
                EditorAid.Data(guiAid, "Flow Rate", context).Value = heatLoad / (specificHeat * deltaTinC * airDensity);

                guiAid.GetCachedViewSpec("Flow Rate", context).RefreshValues(context, true);
            }
            else if (Equals(viewThatChangedName, "Heat Load"))
            {
                double heatLoad = EditorAid.Data(guiAid, "Heat Load", context).GetValueInUnits("W");
                // Kludge: Guarantee that heat load is not tiny by catching it
                if (heatLoad <= 0.001)
                {
                    EditorAid.Data(guiAid, "Heat Load", context).SetValueInUnits("kW", 0.001);
                    guiAid.GetCachedViewSpec("Heat Load", context).RefreshValues(context, true);
                    heatLoad = EditorAid.Data(guiAid, "Heat Load", context).GetValueInUnits("W");
                }

                EditorAid.Data(guiAid, "Flow Rate", context).Value = heatLoad / temperatureHeatLoadConstant;

                guiAid.GetCachedViewSpec("Flow Rate", context).RefreshValues(context, true);
            }
            else if (Equals(viewThatChangedName, "Flow"))
            {
                // Changing the flow type only raises the ChangeDefaults temp flag; no values are
                // recalculated here.
                EditorAid.Temp(guiAid, "ChangeDefaults", context).Value = true;
            }
            else if (Equals(viewThatChangedName, "Swap Flow"))
            {
                // Only Frontflow uses ReverseFrontFlowDirection; Downflow, Upflow and every other
                // flow type go through ReverseFlowDirection.
                if (backCopyOfPdu.Flow == PDU.FlowType.Downflow || backCopyOfPdu.Flow == PDU.FlowType.Upflow)
                {
                    backCopyOfPdu.ReverseFlowDirection(context);
                }
                else if (backCopyOfPdu.Flow == PDU.FlowType.Frontflow)
                {
                    backCopyOfPdu.ReverseFrontFlowDirection(context);
                }
                else
                {
                    backCopyOfPdu.ReverseFlowDirection(context);
                }
                EditorAid.Temp(guiAid, "RefreshAll", context).Value = true;
            }
            else if (Equals(viewThatChangedName, "Rotate"))
            {
                // Each Rotate event turns the copy one step clockwise, requests a repair, and asks
                // the GUI aid to refresh from the copy.
                backCopyOfPdu.RotatePDU(PDU.RotateDirection.Clockwise, context);
                EditorAid.Temp(guiAid, "DoRepair", context).Value = true;

                EditorAid.Temp(guiAid, "RefreshAll", context).Value = true;
                guiAid.ScriptRequestsRefreshFromCopy = true;
            }
            else if (Equals(viewThatChangedName, "ModifiedSupplyButton"))
            {
                // The copy and the "Supply" direction are placed on the context before
                // PDUSupplyAndReturn is constructed from that context and loaded.
                context.AddDataItem("SelectedPDU", backCopyOfPdu);
                context.AddDataItem("AirFlow", "Supply");
                PDUSupplyAndReturn supply = new PDUSupplyAndReturn(context);
                supply.Load();

                EditorAid.Temp(guiAid, "RefreshAll", context).Value = true;
            }
            else if (Equals(viewThatChangedName, "ModifiedReturnButton"))
            {
                // Same sequence as the supply button, with "Return" as the AirFlow item.
                context.AddDataItem("SelectedPDU", backCopyOfPdu);
                context.AddDataItem("AirFlow", "Return");
                PDUSupplyAndReturn supply = new PDUSupplyAndReturn(context);
                supply.Load();

                EditorAid.Temp(guiAid, "RefreshAll", context).Value = true;
            }
            else if (Equals(viewThatChangedName, "Flow Rate"))
            {
                double flowRateCFM = EditorAid.Data(guiAid, "Flow Rate", context).GetValueInUnits("cfm");
            }

            // Set for every branch, and for unmatched names, once past the early exit.
            EditorAid.Temp(guiAid, "RefreshAll", context).Value = true;
        }
    }
}
