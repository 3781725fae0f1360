/*
 * Writes the sensor section of a generated Python-style parameter script by printing assignment
 * lines through Print. SensorSetup pre-sizes one Python list per sensor attribute, prints the
 * room's reference-sensor settings and a list of reference sensor names, then fills each list slot
 * for every active sensor. Sensor roles come from two GUID sets, one from referenceSensorGuids and
 * one from cracSensorGuids. The shared counter m_cnt is reset here and advanced per container
 * entry, so list indexes follow the container's order.
 */
using Welvoro.Comm.Utils;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Gui;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GeneratePara : CompiledScriptEntry
    {

        /// <summary>
        /// Prints nothing past the count line when m_sensorContainer is empty, so the per-sensor
        /// lists are only declared when there is at least one sensor.
        /// </summary>
        void SensorSetup(ICommContext context)
        {


            // Taken as dynamic so room properties such as RSTriggerCriteria_string and
            // RefSensorType are resolved at run time.
            dynamic room = m_room;

            Print("#------------------------------------------------------------------------");
            Print("#------------------Sensor Setup -----------------------------------------");
            Print("#------------------------------------------------------------------------");


            HashSet<String> referenceGuids = referenceSensorGuids();
            HashSet<String> vfdGuids = cracSensorGuids(context);

            var nSensor = m_sensorContainer.Count;
            var nSensorStr = Py.Str(nSensor);
            Print("CS_sensor_obj_count = " + nSensorStr);
            m_cnt = 0;
            if (nSensor > 0)
            {
                // Every list is sized to the full container count, inactive sensors included, so
                // skipped entries keep their initial 0 in the printed script.
                Print("CS_sensor_obj_rawname = [0]*"+nSensorStr);
                Print("CS_sensor_obj_name = [0]*" + nSensorStr);
                Print("CS_sensor_obj_x = [0]*" + nSensorStr);
                Print("CS_sensor_obj_y = [0]*" + nSensorStr);
                Print("CS_sensor_obj_z = [0]*" + nSensorStr);
                Print("CS_sensor_obj_type = [0]*" + nSensorStr);


                //Reference Sensors
                Print("#-------------------------------------------");
                Print("#----------Reference Sensor Data------------");
                Print("#-------------------------------------------");


                // Any value other than the four known codes, such as an empty string, falls back
                // to "average".
                String refcriteria = room.RSTriggerCriteria_string;
                if (refcriteria == "Avg")
                    Print("CS_ref_sensor_trigger_criteria = \"average\"");
                else if (refcriteria == "Rms")
                    Print("CS_ref_sensor_trigger_criteria = \"rms\"");
                else if (refcriteria == "Max")
                    Print("CS_ref_sensor_trigger_criteria = \"maximum\"");
                else if (refcriteria == "Min")
                    Print("CS_ref_sensor_trigger_criteria = \"minimum\"");
                else
                    Print("CS_ref_sensor_trigger_criteria = \"average\"");


                Print("CS_ref_sensor_type = \"" + room.RefSensorType + "\"");

                
                // Collects the converted names of active sensors whose GUID is in the reference
                // set.
                var list_ref_sensor = new List<string>();
                foreach (dynamic obj in m_sensorContainer)
                {
                    if (obj.IsGeometryActive)
                    {

                        if (referenceGuids.Contains((string)obj.GUID))
                        {
                            list_ref_sensor.Add(ConvertName(obj.Name, "Sensor",m_cnt));

                        }
                    }

                }
                // Py.Repr renders the C# list as a Python list literal.
                Print("CS_ref_sensor_list_by_name = " + Py.Repr(list_ref_sensor));


                foreach (dynamic obj in m_sensorContainer)
                {

                    if (obj.IsGeometryActive)
                    {
                        string cnt = Py.Str(m_cnt);
                        // Each coordinate is the translation minus half the size, in feet. For
                        // example, an x translation of 10 ft and a size of 2 ft give cx = 9.
                        var cx = obj["Transform"]["Translation"][0].GetValueInUnits("ft");
                        cx = cx - 0.5 * obj["Size"][0].GetValueInUnits("ft");
                        var cy = obj["Transform"]["Translation"][1].GetValueInUnits("ft");
                        cy = cy - 0.5 * obj["Size"][1].GetValueInUnits("ft");
                        var cz = obj["Transform"]["Translation"][2].GetValueInUnits("ft");
                        cz = cz - 0.5 * obj["Size"][2].GetValueInUnits("ft");
                        Print("CS_sensor_obj_rawname[" + cnt + "] = " + Py.Repr(ConvertName(obj.Name, "Sensor", m_cnt)));
                        Print("CS_sensor_obj_name[" + cnt + "] = \"" + ConvertName(obj.Name,"Sensor",m_cnt) + "\"");
                        Print("CS_sensor_obj_x[" + cnt + "] = \"" + FormatNumber(cx) + "\"");
                        Print("CS_sensor_obj_y[" + cnt + "] = \"" + FormatNumber(cy) + "\"");
                        Print("CS_sensor_obj_z[" + cnt + "] = \"" + FormatNumber(cz) + "\"");


                        // A GUID found in both sets is reported as "reference_sensor", because the
                        // reference check runs first.
                        if (referenceGuids.Contains((string)obj.GUID))
                        {
                            Print("CS_sensor_obj_type[" + cnt + "] = \"reference_sensor\"");
                        }
                        else if (vfdGuids.Contains((string)obj.GUID))
                        {
                            Print("CS_sensor_obj_type[" + cnt + "] = \"vfd\"");
                        }
                        else
                        {
                            Print("CS_sensor_obj_type[" + cnt + "] = \"none\"");
                        }



                    }


                    // Runs for inactive sensors as well, so each printed index matches the
                    // sensor's position in m_sensorContainer, not a count of active sensors.
                    m_cnt += 1;
                }



            }



        }

    }
}
