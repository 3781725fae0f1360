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

        /// <summary>
        /// Writes the CRAC section of the parameter script: the per-trial failure-analysis tables
        /// when they apply, then the server, report and job flags, which are always written.
        /// </summary>
        private void CracParameterVariation(Welvoro.Comm.Context.ICommContext context)
        {
            dynamic var_app = m_app;
            dynamic var_package = m_package;
            dynamic var_cracFailureAnalysisData = m_cracFailureAnalysisData;
            dynamic var_density = m_density;
            String var_strTotalCracs = m_strTotalCracs;
            Print("");
            Print("#------------------CRAC Parameter Variation Parameters -----------------------------");
            Print("");
            if (var_cracFailureAnalysisData != null)
            {
                int otherCoolingMethodCount = 0;
                foreach (dynamic crac in m_cracContainer)
                {
                    if (crac["Cooling Method"].Value != 3)
                    {
                        otherCoolingMethodCount += 1;
                    }
                }

                // Failure analysis is turned off on the shared data object as soon as one unit has
                // a cooling method other than 3, so the flag stays off after this call.
                if (otherCoolingMethodCount > 0)
                {
                    var_cracFailureAnalysisData.UseCracFailureAnalysis = false;
                }

                int fanCoilOffCount = 0;
                foreach (dynamic crac in m_cracContainer)
                {
                    dynamic var_fanOn = crac["Fan On"].Value;
                    dynamic var_coilOn = crac["Coil On"].Value;
                    if (!(Py.Truth(var_coilOn) || Py.Truth(var_fanOn)))
                    {
                        fanCoilOffCount += 1;
                    }
                }

                // A unit with both fan and coil off also disables failure analysis, in the same
                // way as the cooling-method check above.
                if (fanCoilOffCount > 0)
                {
                    var_cracFailureAnalysisData.UseCracFailureAnalysis = false;
                }
                

                if (Py.Truth(var_cracFailureAnalysisData.UseCracFailureAnalysis))
                {
                    Print("CS_parametric_onoff = \"on\"");
                    // Run containers are refreshed before NumberOfTrials is read, so the trial
                    // count and per-trial values below come from the updated data.
                    var_cracFailureAnalysisData.UpdateRunContainers(context);
                    dynamic var_iter = var_cracFailureAnalysisData["NumberOfTrials"].Value;
                    if (var_iter > 0)
                    {
                        // Runs are written as the last zero-based trial index; for example 4
                        // trials give CS_parametric_runs = 3.
                        Print("CS_parametric_runs = " + Py.Str(var_iter - 1));
                        // Each table is pre-sized as trials × units, so every index written below
                        // must stay under var_iter and m_strTotalCracs.
                        Print("" + ("CS_crac_activity_status_CFA = [[0]*" + var_strTotalCracs + " for i in range (" + Py.Str(var_iter) + ")]") + "");
                        Print("" + ("CS_crac_flow_rate_CFA = [[0]*" + var_strTotalCracs + " for i in range (" + Py.Str(var_iter) + ")]") + "");
                        Print("" + ("CS_crac_mass_flow_rate_CFA = [[0]*" + var_strTotalCracs + " for i in range (" + Py.Str(var_iter) + ")]") + "");
                        Print("" + ("CS_crac_flow_out_temp_CFA = [[0]*" + var_strTotalCracs + " for i in range (" + Py.Str(var_iter) + ")]") + "");
                        String var_activeString = "\"active\"";
                        String var_inactiveString = "\"inactive\"";

                        for (int i = 0; i < var_iter; i++)
                        {
                            // The column index restarts at zero for each trial and follows the
                            // order of m_cracContainer, so unit columns line up across trials.
                            int var_tempCount = 0;
                            Print("");
                            Print("#Trial Num = " + Py.Str(i));
                            foreach (dynamic crac in m_cracContainer)
                            {
                                Print("#CRAC_NAME = " + Py.Str(crac.Name));
                                dynamic var_tempStatus = var_cracFailureAnalysisData.GetCracStatus(crac.GUID, i, context).Value;
                                if (var_tempStatus == true)
                                {
                                    Print("CS_crac_activity_status_CFA[" + Py.Str(i) + "][" + Py.Str(var_tempCount) +
                                        "]=" + var_activeString);
                                }
                                else
                                {
                                    Print("CS_crac_activity_status_CFA[" + Py.Str(i) + "][" +
                                    Py.Str(var_tempCount) + "]=" + var_inactiveString);
                                }


                                dynamic var_tempFlowRate = var_cracFailureAnalysisData.GetCracFlowRate(crac.GUID, i, context).Value;
                                Print("CS_crac_flow_rate_CFA[" + Py.Str(i) + "][" + Py.Str(var_tempCount) +
                                    "]=" + FormatNumber(var_tempFlowRate));

                                // Mass flow is the volume flow times m_density; for example a flow
                                // of 2 with a density of 1.2 gives 2.4.
                                Print("CS_crac_mass_flow_rate_CFA[" + Py.Str(i) + "][" + Py.Str(var_tempCount) +
                                    "]=" + FormatNumber(var_tempFlowRate * var_density));

                                // The supply temperature is taken in kelvin whatever the unit set
                                // in the model.
                                dynamic var_tempCracTemp = var_cracFailureAnalysisData.GetCracSupplyTemperature(crac.GUID, i, context).GetValueInUnits(
                                    "K");
                                Print("CS_crac_flow_out_temp_CFA[" + Py.Str(i) + "][" + Py.Str(var_tempCount) +
                                    "]=" + FormatNumber(var_tempCracTemp));

                                var_tempCount = var_tempCount + 1;
                            }
                        }
                    }
                }
                else
                {
                    Print("CS_parametric_onoff = \"off\"");
                }
            }
            Print("");
            Print("#------------------ CRAC Store Case Data on Server -----------------------------");
            Print("");
            var var_globalPref = var_app["Preferences"];

            var var_remote = var_package.Remote.GetChildByName("Store Simulation Files");
            String var_strR = "False";
            // The check matches the text of the child, not a boolean: any string form that
            // contains "False" gives 0, and everything else, including a missing child, gives 1.
            if ((Py.Str(var_remote)).IndexOf(var_strR, StringComparison.Ordinal) >= 0)
            {
                Print("CS_store_case_data_on_server = 0");
            }
            else
            {
                Print("CS_store_case_data_on_server = 1");
            }

            var var_hostFileRemote = var_package.Remote.GetChildByName("Store Hyperlink Files");
            String var_strH = "True";
            // The opposite default applies here: hosting is 1 only when the text contains "True".
            if ((Py.Str(var_hostFileRemote)).IndexOf(var_strH, StringComparison.Ordinal) >= 0)
            {
                Print("CS_report_hosting = 1");
            }
            else
            {
                Print("CS_report_hosting = 0");
            }

            Print("CS_new_report = 1");
            var var_cvfPref = var_globalPref.GetPreferenceAsBool("Advanced/3D File Format", "Turn on CVF", context);
            if (Py.Truth(var_cvfPref))
            {
                Print("CS_cvf_on = 1");
            }
            else
            {
                Print("CS_cvf_on = 0");
            }

            var var_chinReportPref = var_globalPref.GetPreferenceAsBool("Advanced/Report in Chinese", "Report in Chinese",
                context);
            if (Py.Truth(var_chinReportPref))
            {
                Print("CS_chineseReport_on = 1");
            }
            else
            {
                Print("CS_chineseReport_on = 0");
            }

            var var_postReqPref = var_package.Remote.GetChildByName("Post Request");
            // Unlike the two checks above, this tests the truth of the child object itself, not
            // its text.
            if (Py.Truth(var_postReqPref))
            {
                Print("CS_is_post_job = 1");
            }
            else
            {
                Print("CS_is_post_job = 0");
            }
            Print("#END OF PARA----------------------------");
        }
    }
}
