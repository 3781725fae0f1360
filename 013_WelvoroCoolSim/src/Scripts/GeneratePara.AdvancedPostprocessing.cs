/*
 * Writes the advanced post-processing section of the generated parameter script as Python-style
 * assignment lines sent to Print. Advanced post-processing settings held in m_advPostData decide,
 * per quantity and per axis, whether user-built slice commands are printed or a matching default
 * helper is called. Room, ceiling-return and plenum-supply data from shared fields are passed only
 * to the defaults helpers that use them. After the slice section it always emits scale ranges and
 * a pathline density, as long as the settings object exists.
 */
using Welvoro.Comm;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Utils;
using System.ComponentModel.Design;
using static Welvoro.Comm.Utils.Py;

namespace Welvoro.CoolSim.Scripts {
    public partial class GeneratePara : CompiledScriptEntry {
        /// <summary>
        /// Emits everything through Print, so the order of calls here is the order of lines in the
        /// generated script.
        /// </summary>
        private void AdvancedPostprocessing(ICommContext context) {
            // Reading the fields as dynamic lets the string indexers and the Return*SliceData
            // calls bind at runtime, so a missing key or method fails only when this runs.
            dynamic advPostData = m_advPostData;
            dynamic room = m_room;
            // Kept in locals so every PressureYDefaults call below gets the same values.
            var ceilReturn = m_ceilReturn;
            var plenumSupply = m_plenumSupply;
            
            Print("");
            Print("#------------------New Advanced Post processing Parameters -----------------------------");
            Print(""); 
            // With no settings object, only the section banner is printed: no slices, scales or
            // pathlines.
            if (advPostData != null) {
                // Py.Truth decides which of the two branches runs. When it is false, fixed
                // defaults are written instead of the user's choices.
                if (Py.Truth(advPostData["Modify Post Processing"].Value)) {
                    // These counts only select between the user's slices and the defaults. Because
                    // they are dynamic, each "> 0" test below is resolved at runtime against
                    // whatever type the value holds.
                    dynamic numTemp = advPostData["NumberOfTempContour"].Value;
                    dynamic numPres = advPostData["NumberOfPressureContour"].Value;
                    dynamic numVel = advPostData["NumberOfAirVelocityContour"].Value;
                    Print("# Temperature Clouds ");
                    // Each switch becomes a quoted 'on' or 'off' string literal in the output,
                    // never a boolean.
                    if (Py.Truth(advPostData["Cloud ON"].Value)) {
                        Print("CS_temp_clouds_onoff = 'on'");
                    } else {
                        Print("CS_temp_clouds_onoff = 'off'");
                    }
                    Print("# Animation Clouds ");
                    if (Py.Truth(advPostData["Animation ON"].Value)) {
                        Print("CS_animations_onoff = 'on'");
                    } else {
                        Print("CS_animations_onoff = 'off'");
                    }
                    Print("# Velocity Clouds");
                    if (Py.Truth(advPostData["Velocity Contour ON"].Value)) {
                        Print("CS_AdvPostData_VelocityContourON = 'on'");
                    } else {
                        Print("CS_AdvPostData_VelocityContourON = 'off'");
                    }
                    //Temperature Contour Plots
                    if (numTemp > 0) {
                        Print("# Temperature X Slices");
                        // Each returned array holds whole script lines that are printed as they
                        // are; the axis letter picks the slice direction.
                        string[] commandsTX = advPostData.ReturnTempratureSliceData("X", context);
                        if (commandsTX != null) {
                            Print("# Temperature X Slices");
                            for (int i = 0; i < commandsTX.Length; i++) {
                                // Null entries are skipped without leaving a gap, so an array like
                                // [a, null, b] prints just a and b.
                                if (commandsTX[i] != null) {
                                    Print(commandsTX[i]);
                                }
                            }  
                        } else {
                            // Only the X-axis temperature defaults are written here; Y and Z are
                            // decided on their own below.
                            TemperatureXDefaults(room, context);
                        }

                        string[] commandsTY = advPostData.ReturnTempratureSliceData("Y", context);
                        if (commandsTY != null) {
                            Print("# Temperature Y Slices");
                            for (int i = 0; i < commandsTY.Length; i++) {
                                if (commandsTY[i] != null) {
                                    Print(commandsTY[i]);
                                }
                            }
                        } else {
                            TemperatureYDefaults(room, context);
                        } 
                        
                        string[] commandsTZ = advPostData.ReturnTempratureSliceData("Z", context);
                        if (commandsTZ != null) {
                            Print("# Temperature Z Slices");
                            for (int i = 0; i < commandsTZ.Length; i++) {
                                if (commandsTZ[i] != null) {
                                    Print(commandsTZ[i]);
                                }
                            }
                        } else {
                            TemperatureZDefaults(room, context);
                        }                        
                    } else {
                        // A count of 0 or less ignores any stored slices and writes the defaults
                        // for all three axes.
                        TemperatureXDefaults(room, context);
                        TemperatureYDefaults(room, context);
                        TemperatureZDefaults(room, context);
                    }
                    
                    // Pressure Contour Plots
                    if (numPres > 0) {
                        string[] commandsPX = advPostData.ReturnPressureSliceData("X", context);
                        if (commandsPX != null) {
                            Print("# Pressure X Slices");
                            for (int i = 0; i < commandsPX.Length; i++) {
                                if (commandsPX[i] != null) {
                                    Print(commandsPX[i]);
                                }
                            }
                        } else {
                            PressureXDefaults();
                        }

                        string[] commandsPY = advPostData.ReturnPressureSliceData("Y", context);
                        if (commandsPY != null) {
                            Print("# Pressure Y Slices");
                            for (int i = 0; i < commandsPY.Length; i++) {
                                if (commandsPY[i] != null) {
                                    Print(commandsPY[i]);
                                }
                            }
                        } else {
                            PressureYDefaults(room, ceilReturn, plenumSupply); 
                        }

                        string[] commandsPZ = advPostData.ReturnPressureSliceData("Z", context);
                        if (commandsPZ != null) {
                            Print("# Pressure Z Slices");
                            for (int i = 0; i < commandsPZ.Length; i++) {
                                if (commandsPZ[i] != null) {
                                    Print(commandsPZ[i]);
                                }
                            }
                        } else {
                            PressureZDefaults();
                        }
                    } else {
                        PressureXDefaults();
                        PressureYDefaults(room, ceilReturn, plenumSupply);
                        PressureZDefaults();
                    }

                    // Air Velocity Contour Plots
                    if (numVel > 0) {
                        Print("# Air Velocity X Slices");
                        string[] commandsAX = advPostData.ReturnAirVelocitySliceData("X", context);
                        if (commandsAX != null) {
                            Print("# Air Velocity X Slices");
                            for (int i = 0; i < commandsAX.Length; i++) {
                                if (commandsAX[i] != null) {
                                    Print(commandsAX[i]);
                                }
                            }
                        } else {
                            AirVelocityXDefaults(room);
                        }
                        
                        string[] commandsAY = advPostData.ReturnAirVelocitySliceData("Y", context);
                        if (commandsAY != null) {
                            Print("# Air Velocity Y Slices");
                            for (int i = 0; i < commandsAY.Length; i++) {
                                if (commandsAY[i] != null) {
                                    Print(commandsAY[i]);
                                }
                            }
                        } else {
                            AirVelocityYDefaults();
                        }

                        string[] commandsAZ = advPostData.ReturnAirVelocitySliceData("Z", context);
                        if (commandsAZ != null) {
                            Print("# Air Velocity Z Slices");
                            for (int i = 0; i < commandsAZ.Length; i++) {
                                if (commandsAZ[i] != null) {
                                    Print(commandsAZ[i]);
                                }
                            }
                        } else {
                            AirVelocityZDefaults(room);
                        }
                    } else {
                        AirVelocityXDefaults(room);
                        AirVelocityYDefaults();
                        AirVelocityZDefaults(room);
                    }
                } else {
                    // When modification is off, both cloud switches are written as 'off' and
                    // temperature and pressure slices come from defaults. No velocity switch or
                    // air-velocity slices are written in this branch.
                    Print("# Defaults");
                    Print("# Temperature Clouds ");
                    Print("CS_temp_clouds_onoff = 'off'");
                    Print("# Animation Clouds ");
                    Print("CS_animations_onoff = 'off'");
                    
                    TemperatureXDefaults(room, context);
                    TemperatureYDefaults(room, context);
                    TemperatureZDefaults(room, context);

                    PressureXDefaults();
                    PressureYDefaults(room, ceilReturn, plenumSupply);
                    PressureZDefaults();
                }

                // Runs in both branches, so scale and pathline settings always follow the slice
                // section.
                Print("#------------------Contour Plots and Pathlines -----------------------------");
                // The test is an exact, case-sensitive string match on Py.Str of the value. Only
                // "True" gives 0 (automatic scale); any other text, such as "true" or "False",
                // gives 1, so the min and max below are taken as user-defined.
                if (Equals(Py.Str(advPostData["Temperature Auto Scale"].Value), "True")) {
                    Print("CS_user_defined_temp = 0");
                } else {
                    Print("CS_user_defined_temp = 1");
                }
                // Min and max are always printed unquoted with the Py.Str text, even when auto
                // scale makes them unused.
                Print("CS_user_min_temp = " + Py.Str(advPostData["Min Temperature"].Value));
                Print("CS_user_max_temp = " + Py.Str(advPostData["Max Temperature"].Value));
                
                if (Equals(Py.Str(advPostData["Pressure Auto Scale"].Value), "True")) {
                    Print("CS_user_defined_pres = 0");
                } else {
                    Print("CS_user_defined_pres = 1");
                }
                Print("CS_user_min_pres = " + Py.Str(advPostData["Min Pressure"].Value));
                Print("CS_user_max_pres = " + Py.Str(advPostData["Max Pressure"].Value));
                // Unlike min and max, the reference pressure is wrapped in double quotes, so the
                // generated script receives it as a string.
                Print("CS_user_reference_pres = \"" + Py.Str(advPostData["Reference Pressure"].Value) + "\"");
                
                if (Equals(Py.Str(advPostData["Air Velocity Auto Scale"].Value), "True")) {
                    Print("CS_user_defined_velocity = 0");
                } else {
                    Print("CS_user_defined_velocity = 1");
                }
                Print("CS_user_min_velocity = " + Py.Str(advPostData["Min Velocity"].Value));
                Print("CS_user_max_velocity = " + Py.Str(advPostData["Max Velocity"].Value));
                
                // Pathline density is mapped from a label: "Low" gives 3 and "High" gives 9.
                if (Equals(Py.Str(advPostData["Pathlines"].Value), "Low")) {
                    Print("CS_pathlines = 3");
                } else if (Equals(Py.Str(advPostData["Pathlines"].Value), "High")) {
                    Print("CS_pathlines = 9");
                } else {
                    // Any other label, including "Medium", an empty value or a different case such
                    // as "low", falls through to 6.
                    Print("CS_pathlines = 6");
                }
            }
        }
    }
}
