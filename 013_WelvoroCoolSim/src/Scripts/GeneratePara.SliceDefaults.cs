/*
 * Prints Python assignment lines that set default slice positions for temperature, air velocity
 * and pressure plots of a room. Each method prints a comment header, a slice count and a list of
 * that length, then assigns each entry. Most positions sit at one quarter, one half and three
 * quarters of a room dimension in feet. Y velocity uses fixed values, and pressure X has no
 * slices.
 */
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Scripts {
    public partial class GeneratePara : CompiledScriptEntry {
        private void TemperatureZDefaults(dynamic room, ICommContext context) {
            this.Print("#Default Temperature Z Slices");
            this.Print("CS_temp_z_slices_count =3");
            this.Print("CS_temp_z_value = [0]*3");
            // With external flow simulation on, slices span the room's z-axis extent from context
            // instead of its own height.
            if ((room.ExternalFlowSimulation.Value == true)) {
                double minZVal = room.getMinZAxis(context);
                // Despite its name, maxZVal holds the span above the minimum. Example: min 2, max
                // 10 gives span 8 and slices 4, 6, 8.
                double maxZVal = (room.getMaxZAxis(context) - minZVal);
                this.Print(("CS_temp_z_value[0] = " + Py.Str((minZVal + (maxZVal / 4)))));
                this.Print(("CS_temp_z_value[1] = " + Py.Str((minZVal + (maxZVal / 2)))));
                this.Print(("CS_temp_z_value[2] = " + Py.Str((minZVal + ((maxZVal * 3) / 4)))));
            }
            else {
                // Index 2 of Size is read as height; a 12 ft room gives slices 3, 6, 9.
                double roomHeight = room["Size"][2].GetValueInUnits("ft");
                this.Print(("CS_temp_z_value[0] = " + Py.Str((roomHeight / 4))));
                this.Print(("CS_temp_z_value[1] = " + Py.Str((roomHeight / 2))));
                this.Print(("CS_temp_z_value[2] = " + Py.Str(((roomHeight * 3) / 4))));
            }
        }

        private void AirVelocityXDefaults(dynamic room) {
            // Index 0 of Size feeds the X slices here.
            double roomDepth = room["Size"][0].GetValueInUnits("ft");
            this.Print("#Default Air Velocity X Slices");
            this.Print("CS_velocity_x_slices_count = 3");
            this.Print("CS_velocity_x_value = [0]*3");
            this.Print(("CS_velocity_x_value[0] = " + Py.Str((roomDepth / 4))));
            this.Print(("CS_velocity_x_value[1] = " + Py.Str((roomDepth / 2))));
            this.Print(("CS_velocity_x_value[2] = " + Py.Str(((roomDepth * 3) / 4))));
        }

        private void AirVelocityYDefaults() {
            this.Print("#Default Air Velocity Y Slices");
            this.Print("CS_velocity_y_slices_count =2");
            this.Print("CS_velocity_y_value = [0]*2");
            // These Y positions are constants and ignore the room's size.
            this.Print("CS_velocity_y_value[0] = 3");
            this.Print("CS_velocity_y_value[1] = 6");
        }

        private void AirVelocityZDefaults(dynamic room) {
            double roomHeight = room["Size"][2].GetValueInUnits("ft");
            this.Print("#Default Air Velocity Z Slices");
            this.Print("CS_velocity_z_slices_count =3");
            this.Print("CS_velocity_z_value = [0]*3");
            this.Print(("CS_velocity_z_value[0] = " + Py.Str((roomHeight / 4))));
            this.Print(("CS_velocity_z_value[1] = " + Py.Str((roomHeight / 2))));
            this.Print(("CS_velocity_z_value[2] = " + Py.Str(((roomHeight * 3) / 4))));
        }

        private void PressureXDefaults() {
            this.Print("#Default Pressure X Slices");
            // A count of zero yields an empty list, so no value assignments follow.
            this.Print("CS_pres_x_slices_count =0");
            this.Print("CS_pres_x_value = [0]*0");
        }
    }
}
