/*
 * Writes a Python-style baffle block through Print. It first emits the baffle count and
 * zero-filled lists sized to the whole baffle list. It then assigns list entries for each baffle
 * whose geometry is active. Each bound, in feet, is the centre plus or minus half the size on that
 * axis, and the plane, location and flow status become short strings. Only active baffles advance
 * the index, so if any baffle is inactive, the trailing slots keep their 0 placeholders.
 */
using System.Collections.Generic;
using Welvoro.Graphics.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.RSFLib;
using Welvoro.CoolSimRSFLib;
using System.Windows.Forms;
using Welvoro.Comm.Gui;
using System.Drawing;
using Welvoro.Comm.Context;
using Welvoro.Comm;
using Welvoro.CoolSim.Utility;
using Welvoro.CoolSim.Comms;
using System.IO.Compression;

namespace Welvoro.CoolSim.Scripts
{
	public partial class GeneratePara : CompiledScriptEntry
	{
		void BaffleSetup(ICommContext context)
		{
			List<Baffle> Baffles = m_baffleContainer;
			
			Print("#------------------------------------------------------------------------");
			Print("#------------------Baffle Setup -------------------------------------------");
			Print("#------------------------------------------------------------------------");
			
			int baffNum = Baffles.Count;

			Print("CS_baff_count = " + Py.Str(baffNum));

    	    // The lists are declared only when there is at least one baffle; with none, only the
    	    // count line is emitted.
    	    if (0 < baffNum)
			{
			    Print("CS_baff_location = [0]*" + Py.Str(baffNum));
                Print("CS_baff_plane = [0]*" + Py.Str(baffNum));
                 Print("CS_baff_name = [0]*" + Py.Str(baffNum));
                Print("CS_baff_flow_status = [0]*" + Py.Str(baffNum));
                Print("CS_baff_xs  = [0]*" + Py.Str(baffNum));
                Print("CS_baff_xe  = [0]*" + Py.Str(baffNum));
                Print("CS_baff_ys = [0]*" + Py.Str(baffNum));
                Print("CS_baff_ye = [0]*" + Py.Str(baffNum));
                Print("CS_baff_zs = [0]*" + Py.Str(baffNum));
                Print("CS_baff_ze = [0]*" + Py.Str(baffNum));
                Print("CS_baff_face_perm = [0]*" + Py.Str(baffNum));
                Print("CS_baff_por_medium_thick = [0]*" + Py.Str(baffNum));
                Print("CS_baff_por_jump_coeff = [0]*" + Py.Str(baffNum));
                Print("");
                // idx counts only active baffles, so it indexes the emitted lists rather than the
                // position in Baffles.
                int idx = 0;
				foreach(dynamic baff in Baffles)
				{
    			    if(baff.IsGeometryActive)
					{
					    // For example, a translation of 10 ft and a size of 4 ft give xs = 8 and
					    // xe = 12.
					    double xs = baff["Transform"]["Translation"][0].GetValueInUnits("ft") - 0.5* baff["Size"][0].GetValueInUnits("ft");
					    double xe = baff["Transform"]["Translation"][0].GetValueInUnits("ft") + 0.5* baff["Size"][0].GetValueInUnits("ft");
					    double ys = baff["Transform"]["Translation"][1].GetValueInUnits("ft") - 0.5* baff["Size"][1].GetValueInUnits("ft");
					    double ye = baff["Transform"]["Translation"][1].GetValueInUnits("ft") + 0.5* baff["Size"][1].GetValueInUnits("ft");
					    double zs = baff["Transform"]["Translation"][2].GetValueInUnits("ft") - 0.5* baff["Size"][2].GetValueInUnits("ft");
					    double ze = baff["Transform"]["Translation"][2].GetValueInUnits("ft") + 0.5* baff["Size"][2].GetValueInUnits("ft");
					    
					    // Any plane other than YZ or XZ falls back to "xy".
					    string pl = "xy";
					    if(baff.Plane==BafflePlane.YZ)
						    pl = "yz";
					    else if(baff.Plane==BafflePlane.XZ)
						    pl = "xz";
					    
					    string loc = "inroom";
					    // A negative Y translation marks the baffle as in the plenum; zero or
					    // positive counts as in the room.
					    if(baff["Transform"]["Translation"][1].Value < 0)
						    loc = "inplenum";
					    
					    string blockage = "wall";
					    var flow_status = baff["Allow Flow"].Value;
					    // A baffle is porous only when flow is allowed and the open area is above
					    // zero, so allowing flow at 0 percent open still yields "wall".
					    bool isPorousBaff = flow_status && baff["Percent Open Area"].Value > 0;
					    if (isPorousBaff)
						    blockage = "porous";
					    Print("CS_baff_name[" + Py.Str(idx) + "] = \"" + ConvertName(baff.Name, "Baffle", idx) + "\"" );

					    Print("CS_baff_location[" + Py.Str(idx) + "] = \"" + Py.Str(loc)  + "\"");
					    Print("CS_baff_plane[" + Py.Str(idx) + "] = \"" + Py.Str(pl)  + "\"");
					    Print("CS_baff_flow_status[" + Py.Str(idx) + "] = \"" + Py.Str(blockage)  + "\"");
					    Print("CS_baff_xs[" + Py.Str(idx) + "] = " + FormatNumber(xs));
					    Print("CS_baff_xe[" + Py.Str(idx) + "] = " + FormatNumber(xe));
					    Print("CS_baff_ys[" + Py.Str(idx) + "] = " + FormatNumber(ys));
					    Print("CS_baff_ye[" + Py.Str(idx) + "] = " + FormatNumber(ye));
					    Print("CS_baff_zs[" + Py.Str(idx) + "] = " + FormatNumber(zs));
					    Print("CS_baff_ze[" + Py.Str(idx) + "] = " + FormatNumber(ze));
					    // Face permeability and medium thickness are fixed literals written for
					    // every baffle, porous or not.
					    Print("CS_baff_face_perm[" + Py.Str(idx) + "] = 100000");
					    Print("CS_baff_por_medium_thick[" + Py.Str(idx) + "] = 0.15" );
                        // For non-porous baffles the jump coefficient entry keeps its 0
                        // placeholder.
                        if (isPorousBaff)
                        {
							    Print("CS_baff_por_jump_coeff[" + Py.Str(idx) + "] = "  + FormatNumber(GetPorousCoeff(baff["Percent Open Area"].Value)));
						    }
					    Print("");
					    idx = idx+1;
				    }
				}
			}
		}
	}
}
