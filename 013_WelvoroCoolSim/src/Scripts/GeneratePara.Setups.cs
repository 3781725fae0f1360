/*
 * Writes the room, CRAC, opening, obstruction, rack row, supplemental cooler, adaptive tile and
 * grille sections of the parameter script as Python-style assignments, reading the object
 * containers and the room held in fields. Every section except the room prints a header and a
 * count, returns after the count when it is zero, and otherwise declares zero-filled lists of that
 * length before filling one indexed slot per object. Rack rows and cooler rows use nested lists of
 * 51 slots per row, filled from slot 1. RoomSetup stores m_density, which later sections multiply
 * with m3/s flows to get mass flow, so it has to run before them.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GeneratePara : CompiledScriptEntry
    {
        /// <summary>
        /// A length, flow or temperature comm in the given units.
        /// </summary>
        private static double GetValueInUnits(dynamic value, string units)
        {
            // Dispatch is dynamic, so a value without a GetValueInUnits method fails only at run
            // time.
            return value.GetValueInUnits(units);
        }

        /// <summary>
        /// Frames the title between two dashed comment lines, so "Room" gives a middle line
        /// starting "#------------------Room Setup".
        /// </summary>
        private void PrintHeader(string title)
        {
            Print("#------------------------------------------------------------------------");
            Print("#------------------" + title + " Setup -------------------------------------------");
            Print("#------------------------------------------------------------------------");
        }

        /// <summary>
        /// Writes "name = [0]*count" for each list name, so the per-object entries below have
        /// their slots.
        /// </summary>
        private void PrintLists(int count, params string[] names)
        {
            foreach (string name in names)
            {
                // Each name gets its own zero-filled list of count entries, and an empty names
                // array prints nothing.
                Print(name + " = [0]*" + Py.Str(count));
            }
        }

        private void PrintItem(string name, int idx, object value)
        {
            // Strings are wrapped in double quotes and every other value goes through
            // FormatNumber, so a value of 4.0 at idx 2 gives "name[2] = 4" and "active" gives
            // "name[2] = "active"".
            Print(name + "[" + Py.Str(idx) + "] = " + (value is string ? "\"" + value + "\"" : FormatNumber(value)));
        }

        /// <summary>
        /// Writes the extents of a geometry object in feet: its lower corner, its size (under the
        /// given names of width, height and breadth) and the grid row and column of its lower
        /// corner.
        /// </summary>
        private void PrintBox(string prefix, int idx, dynamic obj, string wd = "_wd", string ht = "_ht", string br = "_br")
        {
            // Translation is taken as the centre and half the size is subtracted to get the lower
            // corner; a centre of 6 ft with a size of 4 ft gives 4 ft.
            double x = obj["Transform"]["Translation"][0].GetValueInUnits("ft") - 0.5 * obj["Size"][0].GetValueInUnits("ft");
            double y = obj["Transform"]["Translation"][1].GetValueInUnits("ft") - 0.5 * obj["Size"][1].GetValueInUnits("ft");
            double z = obj["Transform"]["Translation"][2].GetValueInUnits("ft") - 0.5 * obj["Size"][2].GetValueInUnits("ft");
            // The grid row is looked up from the lower-corner z and the column from the
            // lower-corner x, both against m_room.
            PrintItem(prefix + "_row", idx, FindRow(z, m_room));
            PrintItem(prefix + "_col", idx, FindCol(x, m_room));
            // The size suffixes default to _wd, _ht and _br. CracSetup passes _width, _height and
            // _breadth so the names match the lists it declared.
            PrintItem(prefix + wd, idx, obj["Size"][0].GetValueInUnits("ft"));
            PrintItem(prefix + ht, idx, obj["Size"][1].GetValueInUnits("ft"));
            PrintItem(prefix + br, idx, obj["Size"][2].GetValueInUnits("ft"));
            PrintItem(prefix + "_x", idx, x);
            PrintItem(prefix + "_y", idx, y);
            PrintItem(prefix + "_z", idx, z);
        }

        /// <summary>
        /// Components are tested in x, y, z order and the first nonzero one wins. A direction of
        /// (0, -1, 0) gives "y", and a zero vector falls through to "z".
        /// </summary>
        private static string FlowAxis(dynamic obj)
        {
            return obj["Flow Direction"][0].Value != 0 ? "x" : obj["Flow Direction"][1].Value != 0 ? "y" : "z";
        }

        private static string FlowSign(dynamic obj)
        {
            // Only the sign of the sum of all three components counts: (0, -1, 0) gives "-", and a
            // zero vector gives "+".
            double sum = obj["Flow Direction"][0].Value + obj["Flow Direction"][1].Value + obj["Flow Direction"][2].Value;
            return sum < 0 ? "-" : "+";
        }

        /// <summary>
        /// Besides printing the room block, this sets m_ceilReturn, m_plenumSupply and m_density,
        /// which other sections read.
        /// </summary>
        private void RoomSetup(ICommContext context)
        {
            dynamic room = m_room;
            PrintHeader("Room");
            Print("");

            m_ceilReturn = room.CeilingReturn;
            m_plenumSupply = room.RaisedFloor;
            // Density in kg/m3; multiplying it by a flow in m3/s gives a mass flow in kg/s.
            m_density = room.Density.GetValueInUnits("kg/m3");

            double width = room["Size"][0].GetValueInUnits("ft");
            double height = room["Size"][1].GetValueInUnits("ft");
            double breadth = room["Size"][2].GetValueInUnits("ft");
            // Plenum heights are read only when the matching feature is on. Otherwise they are 0,
            // so the depth lines print 0 and CS_room_cp equals the room height.
            double plenum = m_plenumSupply ? room.SupplyPlenumHeight.GetValueInUnits("ft") : 0.0;
            double ceiling = m_ceilReturn ? room.ReturnPlenumHeight.GetValueInUnits("ft") : 0.0;

            Print("CS_cel_return = \"" + (m_ceilReturn ? "True" : "False") + "\"");
            Print("CS_room_count = 1");
            Print("CS_room_name = \"" + ConvertName(Py.Str(room.Name), "Room", 0) + "\"");
            Print("CS_room_wd = " + FormatNumber(width));
            Print("CS_room_ht = " + FormatNumber(height));
            // Room height plus the return plenum height; a 10 ft room with a 2 ft ceiling plenum
            // gives 12.
            Print("CS_room_cp = " + FormatNumber(height + ceiling));
            Print("CS_room_br = " + FormatNumber(breadth));
            Print("CS_room_x = 0");
            Print("CS_room_z = 0");
            Print("CS_ceiling_isoheight = " + FormatNumber(ceiling));
            Print("CS_plenum_depth = " + FormatNumber(plenum));
            // Feet times 12 gives inches, so a 1.5 ft plenum prints 18.
            Print("CS_plenum_depth_in_inch = " + FormatNumber(plenum * 12));
            Print("CS_floor_thick = 0.25");
            // The floor area is rounded to two places before formatting, so 1234.567 prints as
            // 1234.57.
            Print("CS_room_floor_area = " + FormatNumber(Math.Round((double)GetFloorArea(room, context), 2)));
            Print("CS_buffer_depth = 0.25");
            Print("CS_inclined_depth = 0.20");
            // Prints 1 when any supplemental cooler exists and -1 when there is none.
            Print("CS_supcool = " + (m_supCoolContainer.Count > 0 ? "1" : "-1"));
            Print("CS_room_temp = " + FormatNumber(room.Temperature.GetValueInUnits("K")));
            Print("CS_wall_coeff = " + FormatNumber(room.WallThermalResistance.Value));
            Print("CS_air_density = " + FormatNumber(m_density));
            Print("CS_air_op_pressure = " + FormatNumber(room.Pressure.GetValueInUnits("Pa")));
            Print("");
        }

        private void CracSetup(ICommContext context)
        {
            PrintHeader("CRAC");
            int n = m_cracContainer.Count;
            // Stored as a string and set before the zero check, so it holds the count even when no
            // CRACs exist.
            m_strTotalCracs = Py.Str(n);
            Print("CS_crac_count = " + Py.Str(n));
            // With no CRACs only the count line is written, and none of the lists or face tables
            // are declared.
            if (n == 0)
            {
                return;
            }
            PrintLists(n, "CS_crac_name", "CS_crac_row", "CS_crac_col", "CS_crac_width", "CS_crac_height", "CS_crac_breadth",
                "CS_crac_x", "CS_crac_y", "CS_crac_z", "CS_crac_flowtype", "CS_crac_activity_status", "CS_crac_coil_stat",
                "CS_crac_flow_rate", "CS_crac_mass_flow_rate", "CS_crac_flow_out_temp", "CS_crac_temp_drop",
                "CS_crac_thermo_stat", "CS_crac_heat_spn_method", "CS_crac_heat_source", "CS_crac_flow_inlet_count", "CS_crac_flow_outlet_count");
            // Each unit gets seven face slots per table. PrintFaces fills them from index 0 in the
            // order the returns and supplies are listed.
            foreach (string face in new[] { "inlet", "outlet" })
            {
                foreach (string item in new[] { "x_dim", "z_dim", "x_loc", "z_loc" })
                {
                    Print("CS_crac_flow_" + face + "_" + item + " = [[0]*7 for i in range(" + Py.Str(n) + ",)]");
                }
            }
            // idx is the unit's position in the container, so every CRAC gets a slot whether or
            // not it is running.
            int idx = 0;
            foreach (dynamic crac in m_cracContainer)
            {
                PrintItem("CS_crac_name", idx, ConvertName(crac.Name, "CRAC", idx));
                PrintBox("CS_crac", idx, crac, "_width", "_height", "_breadth");
                PrintItem("CS_crac_flowtype", idx, Py.Str(crac.Flow));
                // A unit counts as active when either its fan or its coil is on, so a unit with
                // the fan off and the coil on is still "active".
                PrintItem("CS_crac_activity_status", idx, Py.Truth(crac["Fan On"].Value) || Py.Truth(crac["Coil On"].Value) ? "active" : "inactive");
                PrintItem("CS_crac_coil_stat", idx, Py.Truth(crac["Coil On"].Value) ? "on" : "off");
                double flow = crac["Flow Rate"].GetValueInUnits("m3/s");
                // In m3/s, as the parametric runs' CS_crac_flow_rate_CFA and the mass flow beside it.
                PrintItem("CS_crac_flow_rate", idx, flow);
                // Volume flow times density; 2 m3/s at 1.2 kg/m3 gives 2.4.
                PrintItem("CS_crac_mass_flow_rate", idx, flow * m_density);
                PrintItem("CS_crac_flow_out_temp", idx, crac["Supply Temperature"].GetValueInUnits("K"));
                PrintItem("CS_crac_temp_drop", idx, crac["Temperature Drop"].Value);
                PrintItem("CS_crac_thermo_stat", idx, crac["Thermostat Temperature"].GetValueInUnits("K"));
                // The cooling method (capacity, temperature drop, performance data or supply
                // temperature, as CracCoolingMethod counts them) says which value sets the unit's
                // cooling; its capacity is a heat source that takes heat out of the room.
                PrintItem("CS_crac_heat_spn_method", idx, CracHeatMethods[(int)crac["Cooling Method"].Value]);
                // The capacity is negated, so a 5000 W unit prints -5000.
                PrintItem("CS_crac_heat_source", idx, -crac["Cooling Capacity"].GetValueInUnits("W"));
                // The inlet and outlet counts are the lengths of the Returns and Supplies lists
                // that PrintFaces walks below.
                PrintItem("CS_crac_flow_inlet_count", idx, crac["Returns"].Count);
                PrintItem("CS_crac_flow_outlet_count", idx, crac["Supplies"].Count);
                // Each return (inlet) and supply (outlet) face of the unit is written by its size
                // and offset in feet.
                PrintFaces("CS_crac_flow_inlet", idx, crac, crac["Returns"]);
                PrintFaces("CS_crac_flow_outlet", idx, crac, crac["Supplies"]);
                idx++;
            }
        }

        /// <summary>
        /// Indexed by the Cooling Method value cast to int: 0 is heat_source, 1 temperature, 2
        /// crac_perf_curve and 3 out_temp. Any other value throws IndexOutOfRangeException.
        /// </summary>
        private static readonly string[] CracHeatMethods = { "heat_source", "temperature", "crac_perf_curve", "out_temp" };

        /// <summary>
        /// Writes one row of a face table per face, with k counting from 0 within this unit. Each
        /// face's size comes from GetRetSupLength and GetRetSupWidth, and its offsets from
        /// GetRetSupXOff and GetRetSupZOff, which measure against the unit's size.
        /// </summary>
        private void PrintFaces(string prefix, int idx, dynamic crac, dynamic faces)
        {
            int k = 0;
            foreach (dynamic face in faces)
            {
                // For unit 1 and its first face the slot text is "[1][0] = ".
                string slot = "[" + Py.Str(idx) + "][" + Py.Str(k) + "] = ";
                // Length and width come out as 0 when no component of the face normal is exactly
                // ±1.
                Print(prefix + "_x_dim" + slot + FormatNumber(GetRetSupLength(face)));
                Print(prefix + "_z_dim" + slot + FormatNumber(GetRetSupWidth(face)));
                Print(prefix + "_x_loc" + slot + FormatNumber(GetRetSupXOff(crac, face)));
                Print(prefix + "_z_loc" + slot + FormatNumber(GetRetSupZOff(crac, face)));
                k++;
            }
        }

        private void OpeningSetup(ICommContext context)
        {
            PrintHeader("Opening");
            // Openings are the entries of m_velocityIOContainer, each tagged inlet or outlet
            // below.
            int n = m_velocityIOContainer.Count;
            Print("CS_opening_count = " + Py.Str(n));
            if (n == 0)
            {
                return;
            }
            PrintLists(n, "CS_opening_name", "CS_opening_type", "CS_opening_row", "CS_opening_col", "CS_opening_wd", "CS_opening_ht",
                "CS_opening_br", "CS_opening_x", "CS_opening_y", "CS_opening_z", "CS_opening_flow_rate", "CS_opening_temp",
                "CS_opening_dirn", "CS_opening_vec");
            int idx = 0;
            foreach (dynamic io in m_velocityIOContainer)
            {
                PrintItem("CS_opening_name", idx, ConvertName(io.Name, "Opening", idx));
                PrintItem("CS_opening_type", idx, io.IsInlet ? "inlet" : "outlet");
                PrintBox("CS_opening", idx, io);
                PrintItem("CS_opening_flow_rate", idx, io["Air Flow Rate"].GetValueInUnits("cfm"));
                PrintItem("CS_opening_temp", idx, io["Air Temperature"].GetValueInUnits("K"));
                // A null direction string is replaced with an empty one, so the slot is still
                // written as a quoted string.
                PrintItem("CS_opening_dirn", idx, UnitVecToString(io["UnitVecX"].Value, io["UnitVecY"].Value, io["UnitVecZ"].Value) ?? "");
                // Maps the YZ plane to 0, XZ to 1 and anything else to 2.
                int plane = io.Plane == VelocityIOPlane.YZ ? 0 : io.Plane == VelocityIOPlane.XZ ? 1 : 2;
                // Plane 1 is passed as 0, so YZ and XZ openings both call OpeningSetAngle with 0
                // and every other opening calls it with 2, always with an angle of 0.
                var vec = OpeningSetAngle(plane == 1 ? 0 : plane, 0.0);
                // The three parts of the returned tuple are concatenated as they are, without
                // FormatNumber.
                Print("CS_opening_vec[" + Py.Str(idx) + "] = [" + vec.Item1 + ", " + vec.Item2 + ", " + vec.Item3 + "]");
                idx++;
            }
        }

        private void ObsSetup(ICommContext context)
        {
            PrintHeader("Obs");
            int n = m_blockContainer.Count;
            Print("CS_obs_count = " + Py.Str(n));
            if (n == 0)
            {
                return;
            }
            PrintLists(n, "CS_obs_name", "CS_obs_row", "CS_obs_col", "CS_obs_wd", "CS_obs_ht", "CS_obs_br", "CS_obs_x", "CS_obs_y",
                "CS_obs_z", "CS_obs_shape", "CS_obs_status");
            int idx = 0;
            foreach (dynamic block in m_blockContainer)
            {
                PrintItem("CS_obs_name", idx, ConvertName(block.Name, "Block", idx));
                PrintBox("CS_obs", idx, block);
                PrintItem("CS_obs_shape", idx, Py.Str(block.BlockType));
                // Inactive blocks still take a slot and are only marked "inactive".
                PrintItem("CS_obs_status", idx, block.IsGeometryActive ? "active" : "inactive");
                idx++;
            }
        }

        private void RackSetup(ICommContext context)
        {
            PrintHeader("Rack");
            int n = m_rackContainer.Count;
            Print("CS_rackrow_count = " + Py.Str(n));
            if (n == 0)
            {
                return;
            }
            PrintLists(n, "CS_rackrow_name", "CS_rackrow_grp_indv_count", "CS_rackrow_align_spec", "CS_rackrow_row", "CS_rackrow_col",
                "CS_rackrow_flow_dirn", "CS_rackrow_flow_dirn_sign", "CS_rackrow_heat_source", "CS_rackrow_temp_gain", "CS_rackrow_mass_flow_rate");
            // Racks are written from slot 1, so slot 0 of each row keeps its initial 0.
            Print("CS_rack_wd = [[0]*51 for i in range(" + Py.Str(n) + ",)]");
            Print("CS_rack_ht = [[0]*51 for i in range(" + Py.Str(n) + ",)]");
            Print("CS_rack_br = [[0]*51 for i in range(" + Py.Str(n) + ",)]");
            Print("CS_rack_x = [[0]*51 for i in range(" + Py.Str(n) + ",)]");
            Print("CS_rack_z = [[0]*51 for i in range(" + Py.Str(n) + ",)]");
            // This table starts as "no" in every slot, and RackPrintCutout overwrites the slots of
            // racks that are written.
            Print("CS_rackrow_cable_cutout_status = [[\"no\"]*51 for i in range(" + Py.Str(n) + ",)]");
            // RackPrintCutout fills these per rack slot, counted from 1.
            Print("CS_rackrow_cutout_dim = [0]*" + Py.Str(n));
            foreach (string table in new[] { "CS_rackrow_cutout_x", "CS_rackrow_cutout_z", "CS_rackrow_cutout_popen",
                "CS_rackrow_cutout_area", "CS_rr_cc_out_vol_wd", "CS_rr_cc_out_vol_br", "CS_rr_cc_out_vol_ht", "CS_rr_cc_out_vol_x", "CS_rr_cc_out_vol_z" })
            {
                Print(table + " = [[0]*51 for i in range(" + Py.Str(n) + ",)]");
            }
            int i = 0;
            foreach (dynamic row in m_rackContainer)
            {
                // The row is "x"-aligned only when the x component of Row Direction is exactly 1;
                // -1 or any other value gives "z".
                string align = row["Row Direction"][0].Value == 1 ? "x" : "z";
                PrintItem("CS_rackrow_name", i, ConvertName(row.Name, "Rack Row", i));
                PrintItem("CS_rackrow_grp_indv_count", i, row["Racks"].Count);
                PrintItem("CS_rackrow_align_spec", i, align);
                PrintItem("CS_rackrow_flow_dirn", i, FlowAxis(row));
                PrintItem("CS_rackrow_flow_dirn_sign", i, FlowSign(row));
                PrintItem("CS_rackrow_heat_source", i, row["Heat Load"].GetValueInUnits("W"));
                PrintItem("CS_rackrow_temp_gain", i, row["Temperature Rise"].Value);
                // Per-rack flow times density gives a mass flow in kg/s.
                PrintItem("CS_rackrow_mass_flow_rate", i, row["Flow Rate Per Rack"].GetValueInUnits("m3/s") * m_density);
                // k is the rack's zero-based position in the row. It is advanced only inside
                // RackPrintCutout through the ref argument.
                int k = 0;
                foreach (dynamic rack in row["Racks"])
                {
                    double length = rack["Size"][0].GetValueInUnits("ft");
                    // Size[0] is the rack's length along x and Size[2] its width along z. These
                    // are also the values passed to RackPrintCutout.
                    double width = rack["Size"][2].GetValueInUnits("ft");
                    double height = rack["Size"][1].GetValueInUnits("ft");
                    double x = rack["Transform"]["Translation"][0].GetValueInUnits("ft") - 0.5 * length;
                    double z = rack["Transform"]["Translation"][2].GetValueInUnits("ft") - 0.5 * width;
                    // Only the first rack's lower corner sets the row's grid row and column.
                    if (k == 0)
                    {
                        PrintItem("CS_rackrow_row", i, FindRow(z, m_room));
                        PrintItem("CS_rackrow_col", i, FindCol(x, m_room));
                    }
                    // Slots are k+1, so the first rack of row 0 goes to [0][1].
                    string slot = "[" + Py.Str(i) + "][" + Py.Str(k + 1) + "]";
                    Print("CS_rack_wd" + slot + " = " + FormatNumber(length));
                    Print("CS_rack_ht" + slot + " = " + FormatNumber(height));
                    Print("CS_rack_br" + slot + " = " + FormatNumber(width));
                    Print("CS_rack_x" + slot + " = " + FormatNumber(x));
                    Print("CS_rack_z" + slot + " = " + FormatNumber(z));
                    // RackPrintCutout advances k for every rack.
                    RackPrintCutout(i, rack, ref k, align, length, width, height, x, z);
                }
                i++;
            }
        }

        private void SupCoolSetup(ICommContext context)
        {
            PrintHeader("supcool");
            int n = m_supCoolContainer.Count;
            Print("CS_supcoolrow_count = " + Py.Str(n));
            if (n == 0)
            {
                return;
            }
            PrintLists(n, "CS_supcoolrow_name", "CS_supcoolrow_grp_indv_count", "CS_supcoolrow_make", "CS_supcoolrow_model",
                "CS_supcoolrow_flow_dirn", "CS_supcoolrow_flow_dirn_sign", "CS_supcoolrow_mass_flow_rate", "CS_supcoolrow_sup_temp",
                "CS_supcoolrow_temp_drop", "CS_supcoolrow_cool_cap", "CS_supcoolrow_thermo_stat", "CS_supcoolrow_fan_status",
                "CS_supcoolrow_coil_status");
            // Like the rack tables, coolers are written from slot 1 and slot 0 stays 0.
            Print("CS_supcool_wd = [[0]*51 for i in range(" + Py.Str(n) + ",)]");
            Print("CS_supcool_ht = [[0]*51 for i in range(" + Py.Str(n) + ",)]");
            Print("CS_supcool_br = [[0]*51 for i in range(" + Py.Str(n) + ",)]");
            Print("CS_supcool_x = [[0]*51 for i in range(" + Py.Str(n) + ",)]");
            Print("CS_supcool_y = [[0]*51 for i in range(" + Py.Str(n) + ",)]");
            Print("CS_supcool_z = [[0]*51 for i in range(" + Py.Str(n) + ",)]");
            int i = 0;
            foreach (dynamic row in m_supCoolContainer)
            {
                PrintItem("CS_supcoolrow_name", i, ConvertName(row.Name, "Supplemental Cooler", i));
                // A row without separate coolers is itself the one cooler.
                List<dynamic> coolers = new List<dynamic>();
                foreach (dynamic cooler in row["Coolers"]) coolers.Add(cooler);
                if (coolers.Count == 0) coolers.Add(row);
                // The count is at least 1, because an empty Coolers list is replaced by the row
                // itself.
                PrintItem("CS_supcoolrow_grp_indv_count", i, coolers.Count);
                PrintItem("CS_supcoolrow_make", i, Py.Str(row["Make"].Value));
                PrintItem("CS_supcoolrow_model", i, Py.Str(row["Model"].Value));
                // A cooler blows along its extrusion axis.
                string axis = Py.Str(row.ExtrusionAxis);
                // Uses the last character of the axis text, lowercased, with a "-" sign when the
                // text starts with "Negative"; a value of NegativeZ would give "z" and "-".
                PrintItem("CS_supcoolrow_flow_dirn", i, axis.Substring(axis.Length - 1).ToLowerInvariant());
                PrintItem("CS_supcoolrow_flow_dirn_sign", i, axis.StartsWith("Negative") ? "-" : "+");
                PrintItem("CS_supcoolrow_mass_flow_rate", i, row["Flow Rate"].GetValueInUnits("m3/s") * m_density);
                PrintItem("CS_supcoolrow_sup_temp", i, row["Supply Temperature"].GetValueInUnits("K"));
                PrintItem("CS_supcoolrow_temp_drop", i, row["Temperature Drop"].Value);
                PrintItem("CS_supcoolrow_cool_cap", i, row["Cooling Capacity"].GetValueInUnits("W"));
                PrintItem("CS_supcoolrow_thermo_stat", i, row["Thermostat Temperature"].GetValueInUnits("K"));
                PrintItem("CS_supcoolrow_fan_status", i, Py.Truth(row["Fan On"].Value) ? "on" : "off");
                PrintItem("CS_supcoolrow_coil_status", i, Py.Truth(row["Coil On"].Value) ? "on" : "off");
                // Starts at 1 to match the slot numbering of the rack tables.
                int k = 1;
                foreach (dynamic cooler in coolers)
                {
                    string slot = "[" + Py.Str(i) + "][" + Py.Str(k) + "]";
                    Print("CS_supcool_wd" + slot + " = " + FormatNumber(cooler["Size"][0].GetValueInUnits("ft")));
                    Print("CS_supcool_ht" + slot + " = " + FormatNumber(cooler["Size"][1].GetValueInUnits("ft")));
                    Print("CS_supcool_br" + slot + " = " + FormatNumber(cooler["Size"][2].GetValueInUnits("ft")));
                    // As in PrintBox, each coordinate is the centre minus half the size.
                    Print("CS_supcool_x" + slot + " = " + FormatNumber(cooler["Transform"]["Translation"][0].GetValueInUnits("ft") - 0.5 * cooler["Size"][0].GetValueInUnits("ft")));
                    Print("CS_supcool_y" + slot + " = " + FormatNumber(cooler["Transform"]["Translation"][1].GetValueInUnits("ft") - 0.5 * cooler["Size"][1].GetValueInUnits("ft")));
                    Print("CS_supcool_z" + slot + " = " + FormatNumber(cooler["Transform"]["Translation"][2].GetValueInUnits("ft") - 0.5 * cooler["Size"][2].GetValueInUnits("ft")));
                    k++;
                }
                i++;
            }
        }

        /// <summary>
        /// Power-assist tiles assigned to a rack row; TileSetup counted them in m_tileAdTileCount.
        /// </summary>
        private void AdaptiveTileSetup(ICommContext context)
        {
            dynamic room = m_room;
            PrintHeader("Adaptivetile");
            Print("CS_adaptivetile_count = " + Py.Str(m_tileAdTileCount));
            if (m_tileAdTileCount == 0)
            {
                return;
            }
            PrintLists(m_tileAdTileCount, "CS_adaptivetile_name", "CS_adaptivetilerow_row", "CS_adaptivetilerow_col",
                "CS_adaptivetilerow_percent_open_area", "CS_rackname");
            int idx = 0;
            // Inactive tile rows are skipped as a whole, tiles included.
            foreach (dynamic tileRow in m_tileContainer)
            {
                if (!tileRow.IsGeometryActive) continue;
                foreach (dynamic tile in tileRow["Tiles"])
                {
                    // Tiles that are not power-assist, or whose Rackrow is still the text
                    // "Select", are skipped.
                    if (!tile["Power Assist Tile"].Value || Equals(tile["Rackrow"].Value, "Select")) continue;
                    double x = tile["Transform"]["Translation"][0].GetValueInUnits("ft") - 0.5 * tile["Size"][0].GetValueInUnits("ft");
                    double z = tile["Transform"]["Translation"][2].GetValueInUnits("ft") - 0.5 * tile["Size"][2].GetValueInUnits("ft");
                    // idx counts only the tiles actually written, so it must stay within
                    // m_tileAdTileCount to fit the lists declared above.
                    PrintItem("CS_adaptivetile_name", idx, ConvertName(tile.Name, "Adaptive Tile", idx));
                    PrintItem("CS_adaptivetilerow_row", idx, FindRow(z, room));
                    PrintItem("CS_adaptivetilerow_col", idx, FindCol(x, room));
                    PrintItem("CS_adaptivetilerow_percent_open_area", idx, tile["Percent Open Area"].Value);
                    // The rack row name is converted using the tile's index, not the rack row's
                    // own container index.
                    PrintItem("CS_rackname", idx, ConvertName(Py.Str(tile["Rackrow"].Value), "Rack Row", idx));
                    idx++;
                }
            }
        }

        private void GrilleSetup(ICommContext context)
        {
            PrintHeader("gril");
            int n = m_grillContainer.Count;
            Print("CS_gril_count = " + Py.Str(n));
            if (n == 0)
            {
                return;
            }
            PrintLists(n, "CS_gril_name", "CS_gril_row", "CS_gril_col", "CS_gril_wd", "CS_gril_ht", "CS_gril_br", "CS_gril_x", "CS_gril_y",
                "CS_gril_z", "CS_gril_open_area", "CS_gril_face_perm", "CS_gril_por_medium_thick", "CS_gril_por_jump_coeff");
            int idx = 0;
            foreach (dynamic grill in m_grillContainer)
            {
                // The name goes through GrilleAsciiXmlCharRefRepr instead of PrintItem's quoting.
                Print("CS_gril_name[" + Py.Str(idx) + "] = " + GrilleAsciiXmlCharRefRepr(ConvertName(grill.Name, "Grille", idx)));
                PrintBox("CS_gril", idx, grill);
                dynamic open = grill["Percent Open Area"].Value;
                PrintItem("CS_gril_open_area", idx, open);
                // Face permeability and porous medium thickness are the same constants for every
                // grille.
                Print("CS_gril_face_perm[" + Py.Str(idx) + "] = 100000");
                Print("CS_gril_por_medium_thick[" + Py.Str(idx) + "] = 0.15");
                // A grille with 0 percent open makes GetPorousCoeff throw ParaFileDataError, which
                // ends this section at that grille.
                PrintItem("CS_gril_por_jump_coeff", idx, GetPorousCoeff(open));
                idx++;
            }
        }
    }
}
