/*
 * Emits the CRAC parameter-variation section and the server and report flags of a generated
 * Python-style parameter script, one assignment line per Print call. When failure-analysis data
 * exists, it first turns the analysis off if any CRAC has a cooling method other than 3 or has
 * both fan and coil off. Otherwise it refreshes the run containers and writes each CRAC's activity
 * status, volumetric and mass flow rate, and supply temperature in kelvin, for every trial in
 * container order. It then reads remote package children and global preferences to print 0/1
 * flags, and ends with an end-of-parameters marker.
 */
using System;
using System.IO;
using System.Windows;
using System.Windows.Forms;
using Welvoro.CoolSimRSFLib;
using Welvoro.Comm;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GeneratePara : CompiledScriptEntry
    {

        private void CracParameterVariation(Welvoro.Comm.Context.ICommContext context)
        {
            dynamic package = m_package;
            dynamic cracFailureAnalysisData = m_cracFailureAnalysisData;
            String totalCracs = m_strTotalCracs;
            Print("");
            Print("#------------------CRAC Parameter Variation Parameters -----------------------------");
            Print("");
            if (cracFailureAnalysisData != null)
            {
                // The count only drives a decision: a single CRAC whose Cooling Method is not 3
                // turns failure analysis off for the whole package.
                int otherCoolingMethodCount = 0;
                foreach (dynamic crac in m_cracContainer)
                {
                    if (crac["Cooling Method"].Value != 3)
                    {
                        otherCoolingMethodCount += 1;
                    }
                }

                if (otherCoolingMethodCount > 0)
                {
                    cracFailureAnalysisData.UseCracFailureAnalysis = false;
                }

                int fanCoilOffCount = 0;
                foreach (dynamic crac in m_cracContainer)
                {
                    dynamic fanOn = crac["Fan On"].Value;
                    dynamic coilOn = crac["Coil On"].Value;
                    // A CRAC counts as off only when both flags are falsy, so a fan running with
                    // its coil off still passes.
                    if (!(Py.Truth(coilOn) || Py.Truth(fanOn)))
                    {
                        fanCoilOffCount += 1;
                    }
                }

                if (fanCoilOffCount > 0)
                {
                    cracFailureAnalysisData.UseCracFailureAnalysis = false;
                }
                

                // The flag is read after both checks so either one can force "off". If the data
                // already held false, "off" is printed even when every CRAC passes.
                if (Py.Truth(cracFailureAnalysisData.UseCracFailureAnalysis))
                {
                    Print("CS_parametric_onoff = \"on\"");
                    // Runs before NumberOfTrials and the per-trial getters are read, so those see
                    // the refreshed run containers.
                    cracFailureAnalysisData.UpdateRunContainers(context);
                    dynamic trialCount = cracFailureAnalysisData["NumberOfTrials"].Value;
                    // With zero or fewer trials, only the "on" flag is printed and no tables
                    // follow.
                    if (trialCount > 0)
                    {
                        // Runs are printed as one less than the trial count. For example, 5 trials
                        // print CS_parametric_runs = 4, while the tables below get 5 rows.
                        Print("CS_parametric_runs = " + Py.Str(trialCount - 1));
                        // Each table is pre-sized as trials × units, so every index written below
                        // must stay under trialCount and m_strTotalCracs.
                        Print("" + ("CS_crac_activity_status_CFA = [[0]*" + totalCracs + " for i in range (" + Py.Str(trialCount) + ")]") + "");
                        Print("" + ("CS_crac_flow_rate_CFA = [[0]*" + totalCracs + " for i in range (" + Py.Str(trialCount) + ")]") + "");
                        Print("" + ("CS_crac_mass_flow_rate_CFA = [[0]*" + totalCracs + " for i in range (" + Py.Str(trialCount) + ")]") + "");
                        Print("" + ("CS_crac_flow_out_temp_CFA = [[0]*" + totalCracs + " for i in range (" + Py.Str(trialCount) + ")]") + "");

                        for (int i = 0; i < trialCount; i++)
                        {
                            // Restarts at 0 each trial and rises once per CRAC in container order,
                            // so column j names the same CRAC in every trial row.
                            int cracIndex = 0;
                            Print("");
                            Print("#Trial Num = " + Py.Str(i));
                            foreach (dynamic crac in m_cracContainer)
                            {
                                Print("#CRAC_NAME = " + Py.Str(crac.Name));
                                dynamic cracStatus = cracFailureAnalysisData.GetCracStatus(crac.GUID, i, context).Value;
                                // Compared with == true, so any status other than true prints
                                // "inactive".
                                if (cracStatus == true)
                                {
                                    Print("CS_crac_activity_status_CFA[" + Py.Str(i) + "][" + Py.Str(cracIndex) +
                                        "]=\"active\"");
                                }
                                else
                                {
                                    Print("CS_crac_activity_status_CFA[" + Py.Str(i) + "][" +
                                    Py.Str(cracIndex) + "]=\"inactive\"");
                                }


                                dynamic flowRate = cracFailureAnalysisData.GetCracFlowRate(crac.GUID, i, context).Value;
                                Print("CS_crac_flow_rate_CFA[" + Py.Str(i) + "][" + Py.Str(cracIndex) +
                                    "]=" + FormatNumber(flowRate));

                                // Mass flow is the flow rate times m_density. For example, a flow
                                // of 2.0 with a density of 1.2 is formatted from 2.4.
                                Print("CS_crac_mass_flow_rate_CFA[" + Py.Str(i) + "][" + Py.Str(cracIndex) +
                                    "]=" + FormatNumber(flowRate * m_density));

                                // Temperature is converted to kelvin before printing, while the
                                // flow rate is printed in whatever units the getter returns.
                                dynamic supplyTemperature = cracFailureAnalysisData.GetCracSupplyTemperature(crac.GUID, i, context).GetValueInUnits(
                                    "K");
                                Print("CS_crac_flow_out_temp_CFA[" + Py.Str(i) + "][" + Py.Str(cracIndex) +
                                    "]=" + FormatNumber(supplyTemperature));

                                cracIndex = cracIndex + 1;
                            }
                        }
                    }
                }
                else
                {
                    Print("CS_parametric_onoff = \"off\"");
                }
            }
            // This section is printed whether or not failure-analysis data exists.
            Print("");
            Print("#------------------ CRAC Store Case Data on Server -----------------------------");
            Print("");
            var globalPref = m_app["Preferences"];

            var storeSimulationFiles = package.Remote.GetChildByName("Store Simulation Files");
            // This is an ordinal, case-sensitive search of the child's text. It yields 0 only when
            // "False" appears, so any other text stores case data.
            if ((Py.Str(storeSimulationFiles)).IndexOf("False", StringComparison.Ordinal) >= 0)
            {
                Print("CS_store_case_data_on_server = 0");
            }
            else
            {
                Print("CS_store_case_data_on_server = 1");
            }

            var storeHyperlinkFiles = package.Remote.GetChildByName("Store Hyperlink Files");
            // The opposite default: hosting is 1 only when the child's text contains "True".
            if ((Py.Str(storeHyperlinkFiles)).IndexOf("True", StringComparison.Ordinal) >= 0)
            {
                Print("CS_report_hosting = 1");
            }
            else
            {
                Print("CS_report_hosting = 0");
            }

            // Printed as 1 unconditionally.
            Print("CS_new_report = 1");
            var cvfPref = globalPref.GetPreferenceAsBool("Advanced/3D File Format", "Turn on CVF", context);
            if (Py.Truth(cvfPref))
            {
                Print("CS_cvf_on = 1");
            }
            else
            {
                Print("CS_cvf_on = 0");
            }

            var chineseReportPref = globalPref.GetPreferenceAsBool("Advanced/Report in Chinese", "Report in Chinese",
                context);
            if (Py.Truth(chineseReportPref))
            {
                Print("CS_chineseReport_on = 1");
            }
            else
            {
                Print("CS_chineseReport_on = 0");
            }

            // Unlike the two children above, this child is tested by truthiness rather than by its
            // text.
            var postRequest = package.Remote.GetChildByName("Post Request");
            if (Py.Truth(postRequest))
            {
                Print("CS_is_post_job = 1");
            }
            else
            {
                Print("CS_is_post_job = 0");
            }
            // Closing marker of the parameter block, printed last on every path.
            Print("#END OF PARA----------------------------");
        }
    }
}
