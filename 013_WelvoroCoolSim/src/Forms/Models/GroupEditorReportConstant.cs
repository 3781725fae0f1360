/*
 * Supplies fixed English captions for object counts and detail entries in a group report, one
 * read-only string property per caption.
 */
using System;

namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// Holds no fields; every member is an instance getter returning the same literal on each read,
    /// so any instance gives identical text.
    /// </summary>
    public class GroupEditorReportConstant
    {
        public String Number_of_RACK_rows { get { return "Number of RACK rows"; } }
        public String Number_of_VelocityIOs { get { return "Number of VelocityIOs"; } }
        public String Total_number_of_RACK { get { return "Total number of RACK"; } }
        public String Number_of_TILE_rows { get { return "Number of TILE rows"; } }
        public String Total_number_of_TILE { get { return "Total number of TILE"; } }
        /// <summary>
        /// The name says PDU but the caption reads HDU, as with View_Edit_PDU_Details; callers use
        /// the PDU name while users see HDU.
        /// </summary>
        public String Number_of_PDUs { get { return "Number of HDUs"; } }
        public String Number_of_Baffles { get { return "Number of Baffles"; } }
        public String Number_of_Diffusers { get { return "Number of Diffusers"; } }
        public String Number_of_Grills { get { return "Number of Grills"; } }
        public String Total_number_of_CRAC_units { get { return "Total Number Of CRAC units"; } }
        public String View_Edit_CRAC_Details { get { return "CRAC details"; } }
        public String View_Edit_VelocityIO_Details { get { return "VelocityIO Details"; } }
        public String View_Edit_RACK_Details { get { return "RACK details"; } }
        public String View_Edit_PDU_Details { get { return "HDU details"; } }
        public String View_Edit_BAFFLE_Details { get { return "BAFFLE details"; } }
        public String View_Edit_GRILL_Details { get { return "GRILL details"; } }
        /// <summary>
        /// The CABLE, DIFFUSER and SupCooler detail captions carry "View or Edit" wording, while
        /// the detail captions above name only the details.
        /// </summary>
        public String View_Edit_CABLE_Details { get { return "View or Edit CABLE details"; } }
        public String View_Edit_DIFFUSER_Details { get { return "View or Edit DIFFUSER details"; } }
        public String View_Edit_SupCooler_Details { get { return "View or Edit SupplementalCooler details"; } }
        public String Number_of_SupCooler { get { return "Number of SupplementalCooler"; } }
        public String Number_of_Cables { get { return "Number of Cables"; } }
        public String View_Edit_Tile_Details { get { return "Tile Details"; } }
    }
}
