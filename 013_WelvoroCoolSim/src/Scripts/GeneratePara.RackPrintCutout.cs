/*
 * Emits, for rack row i and slot k, Print lines that assign CoolSim cutout variables, using
 * 1-based slot indices (k+1). RackPrintCutout picks a margin from the slot size, positions the
 * cutout panel and its outlet volume along the row axis named by align, and advances the caller's
 * k by one in both branches so consecutive calls walk the slots.
 */
namespace Welvoro.CoolSim.Scripts {
    using System.Runtime.CompilerServices;
    using System.Timers;
    using Welvoro.Comm.Graphics;
    using Welvoro.Comm.Gui;
    using Welvoro.Comm.Utils;

    /// <summary>
    ///       Generate CoolSim base vairables, num of Racks, Workload type, AF amount, 
    /// </summary>
    
    
	public partial class GeneratePara: CompiledScriptEntry {
		
		/// <summary>
		/// k is shared with the caller by ref; positions along the row axis are offset by k times
		/// the slot length (align "x") or the slot width (any other align).
		/// </summary>
		private void RackPrintCutout(int i, dynamic item, ref int k, string align, double length, double width, double height, double xPos, double zPos) {
			if (item["Cutouts"].Count > 0)  {
				Print(("CS_rackrow_cable_cutout_status[" + Py.Str(i) + "][" + Py.Str((k+1)) + "] = \"yes\""));
				double panelX = 0;
				double panelZ = 0;
				double panelL = 0;
				double panelW = 0;
				double panelLength = 0;
				double panelWidth = 0;
				// If cutout size >= 1.5, panel_dim = 0.5
				bool wideMargin = length >= 1.5 && width >= 1.5;
				// Example: align "x", xPos 1, k 2 and length 2 give panelX 1 + 4 + 0.75 = 5.75,
				// panelZ 1 + 4 + 0.25 = 5.25 and panelLength 1.5.
				if (wideMargin) {
					if (align == "x") {
						panelX = xPos + k*length + (length-0.5)/2;
						panelZ = xPos + k*length + 0.25;
						panelL = zPos + (width-0.5)/2;
						panelW = zPos + 0.25;
					} else {
						panelX = xPos + (length-0.5)/2;
						panelZ = xPos + 0.25;
						panelL = zPos + k*width + (width-0.5)/2;
						panelW = zPos + k*width + 0.25;
					}
					panelLength = length - 0.5;
					panelWidth = width - 0.5;
				// else panel_dim = 0.25	
				} else {
					if (align == "x") {
						panelX = xPos + k*length + (length-0.25)/2;
						panelZ = xPos + k*length + 0.125;
						panelL = zPos + (width-0.25)/2;
						panelW = zPos + 0.125;
					} else {
						panelX = xPos + (length-0.25)/2;
						panelZ = xPos + 0.125;
						panelL = zPos + k*width + (width-0.25)/2;
						panelW = zPos + k*width + 0.125;
					}
					panelLength = length - 0.25;
					panelWidth = width - 0.25;
				}
                // This line prints the margin used above, 0.5 or 0.25.
                Print(("CS_rackrow_cutout_dim[" + Py.Str(i) + "] = " + (wideMargin ? "0.5" : "0.25")));
				Print(("CS_rackrow_cutout_x[" + Py.Str(i) + "][" + Py.Str((k+1)) + "] = " + FormatNumber(panelX)));
				Print(("CS_rackrow_cutout_z[" + Py.Str(i) + "][" + Py.Str((k+1)) + "] = " + FormatNumber(panelL)));
				// Percent open area and area come only from the first Cutouts entry; the area
				// multiplies Size elements 0 and 2.
				Print(("CS_rackrow_cutout_popen[" + Py.Str(i) + "][" + Py.Str((k+1)) + "] = " + FormatNumber(item["Cutouts"][0]["Percent Open Area"].Value)));
				Print(("CS_rackrow_cutout_area[" + Py.Str(i) + "][" + Py.Str((k+1)) + "] = " + FormatNumber(item["Cutouts"][0]["Size"][0].Value * item["Cutouts"][0]["Size"][2].Value)));
				Print(("CS_rr_cc_out_vol_wd[" + Py.Str(i) + "] = " + FormatNumber(panelLength)));
				Print(("CS_rr_cc_out_vol_br[" + Py.Str(i) + "] = " + FormatNumber(panelWidth)));
				// The outlet volume height is the rack height less one.
				Print(("CS_rr_cc_out_vol_ht[" + Py.Str(i) + "] = " + FormatNumber(height-1)));
				Print(("CS_rr_cc_out_vol_x[" + Py.Str(i) + "][" + Py.Str((k+1)) + "] = " + FormatNumber(panelZ)));
				Print(("CS_rr_cc_out_vol_z[" + Py.Str(i) + "][" + Py.Str((k+1)) + "] = " + FormatNumber(panelW)));
				k = k + 1;
			} else {
				// An empty Cutouts list still uses up a slot index, printing status "no".
				Print(("CS_rackrow_cable_cutout_status[" + Py.Str(i) + "][" + Py.Str((k+1)) + "] = \"no\""));
				k = k + 1;
			}
        }
	}
}
