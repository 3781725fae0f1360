/*
 * Prints default pressure Y slice settings as Python-style assignment lines, one slice for each
 * plenum present: a return plenum above the ceiling, a supply plenum below the floor, or neither.
 * Heights are read in feet.
 */
using System;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Security.Cryptography;
using Microsoft.VisualBasic;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Utils;
using Application = System.Windows.Forms.Application;
using Font = System.Drawing.Font;
using DataTable = System.Data.DataTable;
using Convert = System.Convert; 

namespace Welvoro.CoolSim.Scripts 
{
    public partial class GeneratePara : CompiledScriptEntry 
    {
        private void PressureYDefaults(dynamic room, bool ceilReturn, bool plenumSupply)
        {

            this.Print("#Default Pressure Y Slices");
            // With both plenums present, index 0 holds the return slice and index 1 holds the
            // supply slice.
            if (ceilReturn & plenumSupply)
            {
                this.Print("CS_pres_y_slices_count = 2");
                this.Print("CS_pres_y_value = [0]*2");
                // This is the midpoint of the return plenum above the room: a Size[1] of 10 ft and
                // a 2 ft plenum give 10 + 2/2 = 11.
                Print("CS_pres_y_value[0] = " + FormatNumber(room["Size"][1].GetValueInUnits("ft") + room["Return Plenum Height"].GetValueInUnits("ft") / 2));
                // The minus sign is added as text, which puts the slice half the supply plenum
                // depth below zero, e.g. -0.5 for a 1 ft plenum.
                Print("CS_pres_y_value[1] = -" + Py.Str(room["Supply Plenum Height"].GetValueInUnits("ft") / 2));
            }
            else if (ceilReturn)
            {
                this.Print("CS_pres_y_slices_count = 1");
                this.Print("CS_pres_y_value = [0]*1");
                Print("CS_pres_y_value[0] = " + FormatNumber(room["Size"][1].GetValueInUnits("ft") + room["Return Plenum Height"].GetValueInUnits("ft") / 2));
            }
            else if (plenumSupply)
            {
                this.Print("CS_pres_y_slices_count = 1");
                this.Print("CS_pres_y_value = [0]*1");
                Print("CS_pres_y_value[0] = -" + Py.Str(room["Supply Plenum Height"].GetValueInUnits("ft") / 2));
            }
            else
            {
                // Even with no slices, an empty list is printed, so the value variable is still
                // defined.
                this.Print("CS_pres_y_slices_count = 0");
                this.Print("CS_pres_y_value = [0]*0");
            }

        }
    }
}
