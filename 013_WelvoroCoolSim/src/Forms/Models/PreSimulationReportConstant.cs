/*
 * Supplies fixed display labels for the pre-simulation report, one read-only instance property per
 * entry, each returning a constant string. Nothing is computed or stored, so every instance
 * returns the same text. Property names and returned text often differ, so a maintainer searching
 * by label must search the string rather than the name.
 */
namespace Welvoro.CoolSim.Forms.Models
{
	/// <summary>
	/// Instance properties rather than constants, so callers need an object of this class to read a
	/// label.
	/// </summary>
	public class PreSimulationReportConstant
	{
		public string Room_dimensions
		{
			get { return "Room dimensions"; }
		}
		public string Room_floor_area
		{
			get { return "Room floor area"; }
		}
		public string Supply_plenum_height
		{
			get { return "Supply plenum height"; }
		}
		public string Return_plenum_height
		{
			get { return "Return plenum height"; }
		}
		/// <summary>
		/// The Room_ prefix is kept on this name, but the label reads as air density.
		/// </summary>
		public string Room_Density
		{
			get { return "Air Density"; }
		}
		/// <summary>
		/// Named for the room but labelled as the data centre altitude.
		/// </summary>
		public string Room_Altitude
		{
			get { return "Data Center Altitude"; }
		}
		/// <summary>
		/// The next three counts, and the three flow and three capacity labels after them, come in
		/// the same Downflow, Frontflow and Upflow order.
		/// </summary>
		public string Number_of_Downflow_CRAC_units
		{
			get { return "Number of Downflow CRAC units"; }
		}
		public string Number_of_Frontflow_CRAC_units
		{
			get { return "Number of Frontflow CRAC units"; }
		}
		public string Number_of_Upflow_CRAC_units
		{
			get { return "Number of Upflow CRAC units"; }
		}
		public string Supply_air_flow_rate_from_Downflow_CRACs
		{
			get { return "Total air supplied from Downflow CRACs"; }
		}
		public string Supply_air_flow_rate_from_Frontflow_CRACs
		{
			get { return "Total air supplied from Frontflow CRACs"; }
		}
		public string Supply_air_flow_rate_from_Upflow_CRACs
		{
			get { return "Total air supplied from Upflow CRACs"; }
		}
		/// <summary>
		/// Labels for totals sit beside the per-type entries they sum, with their own wording and
		/// capitalisation.
		/// </summary>
		public string Total_Supply_air_flow_rate
		{
			get { return "Total Supply air flow rate"; }
		}
		public string Estimated_Downflow_CRAC_cooling_capacity
		{
			get { return "Estimated Downflow CRAC cooling capacity"; }
		}
		public string Estimated_Frontflow_CRAC_cooling_capacity
		{
			get { return "Estimated Frontflow CRAC cooling capacity"; }
		}
		public string Estimated_Upflow_CRAC_cooling_capacity
		{
			get { return "Estimated Upflow CRAC cooling capacity"; }
		}
		/// <summary>
		/// The RACK label group covers heat load, rows, count and demanded air.
		/// </summary>
		public string Heat_Load_RACK
		{
			get { return "Heat Load RACK"; }
		}
		public string Number_of_RACK_rows
		{
			get { return "Number of RACK rows"; }
		}
		public string Number_of_VelocityIOs
		{
			get { return "Number of VelocityIOs"; }
		}
		public string Total_number_of_RACK
		{
			get { return "Total number of RACK"; }
		}
		public string Demand_air_flow_rate_from_RACK
		{
			get { return "Total air demanded by RACKs"; }
		}
		public string TileRow_Area
		{
			get { return "TileRow Area"; }
		}
		public string Number_of_TILE_rows
		{
			get { return "Number of TILE rows"; }
		}
		public string Total_number_of_TILE
		{
			get { return "Total number of TILE"; }
		}
		public string Tile_Percentage_Opening
		{
			get { return "Tile Percentage Opening"; }
		}
		/// <summary>
		/// Every PDU-named property in this class returns text that says HDU instead, including the
		/// details label further down.
		/// </summary>
		public string Number_of_PDUs
		{
			get { return "Number of HDUs"; }
		}
		public string Demand_air_flow_rate_from_PDU
		{
			get { return "Total air demanded by HDUs"; }
		}
		public string Heat_Load_PDU
		{
			get { return "Heat Load HDU"; }
		}
		public string Number_of_Baffles
		{
			get { return "Number of Baffles"; }
		}
		public string Number_of_Diffusers
		{
			get { return "Number of Diffusers"; }
		}
		public string Number_of_Grills
		{
			get { return "Number of Grills"; }
		}
		public string Grills_Area
		{
			get { return "Grills Area"; }
		}
		public string Total_Demand_air_flow_rate
		{
			get { return "Total Demand air flow rate"; }
		}
		/// <summary>
		/// A plain label and a WARNING-prefixed variant exist for this index and for tile pressure
		/// loss; the warning forms come further down.
		/// </summary>
		public string Return_Temperature_Index_Percentage
		{
			get { return "Return Temperature Index %"; }
		}
		public string Estimated_average_flow_rate_through_perforated_tiles
		{
			get { return "Estimated average flow rate through perforated tiles"; }
		}
		public string Estimated_average_pressure_drop_across_the_tiles
		{
			get { return "Estimated average pressure drop across the tiles"; }
		}
		public string Estimated_average_flow_rate_through_Grills
		{
			get { return "Estimated average flow rate through Grills"; }
		}
		public string Estimated_heat_density
		{
			get { return "Estimated heat density"; }
		}
		public string Total_IT_cooling_load
		{
			get { return "Total IT cooling load"; }
		}

		/// <summary>
		/// Text capitalises Number Of differently from the Number of labels above.
		/// </summary>
		public string Total_number_of_CRAC_units
		{
			get { return "Total Number Of CRAC units"; }
		}
		public string WARNING_Return_Temperature_Index
		{
			get { return "WARNING :Return Temperature Index %"; }
		}
		public string WARNING_Preassure_loss_through_tiles
		{
			get { return "WARNING :Preassure loss through tiles"; }
		}
		/// <summary>
		/// The View or Edit labels name one equipment type each; the wording of the type in the
		/// text does not always match the property name.
		/// </summary>
		public string View_Edit_CRAC_Details
		{
			get { return "View or Edit CRAC details"; }
		}
		public string View_Edit_VelocityIO_Details
		{
			get { return "View or Edit VelocityIO Details"; }
		}
		public string View_Edit_RACK_Details
		{
			get { return "View or Edit RACK details"; }
		}
		public string View_Edit_PDU_Details
		{
			get { return "View or Edit HDU details"; }
		}
		public string View_Edit_BAFFLE_Details
		{
			get { return "View or Edit BAFFLE details"; }
		}
		public string Total_number_of_BAFFLE_units
		{
			get { return "Total Number Of BAFFLE units"; }
		}
		public string View_Edit_GRILL_Details
		{
			get { return "View or Edit GRILL details"; }
		}
		public string View_Edit_CABLE_Details
		{
			get { return "View or Edit CABLE details"; }
		}
		public string View_Edit_DIFFUSER_Details
		{
			get { return "View or Edit DIFFUSER details"; }
		}
		public string Total_number_of_Diffusers
		{
			get { return "Total number of Diffusers"; }
		}
		/// <summary>
		/// SupCooler-named properties return SupplementalCooler or generic wording in their text.
		/// </summary>
		public string View_Edit_SupCooler_Details
		{
			get { return "View or Edit SupplementalCooler details"; }
		}
		public string Number_of_SupCooler
		{
			get { return "Number of SupplementalCooler"; }
		}
		public string Number_of_Cables
		{
			get { return "Number of Cables"; }
		}
		public string View_Edit_Tile_Details
		{
			get { return "View or Edit Tile Details"; }
		}
		public string Baffles_Area
		{
			get { return "Baffles Area"; }
		}
		public string Baffle_Percentage_Opening
		{
			get { return "Baffle Percentage Opening"; }
		}
		public string VelocityIO_AirFlowRate
		{
			get { return "VelocityIO AirFlowRate"; }
		}
		public string Grill_Percentage_Opening
		{
			get { return "Grill Percentage Opening"; }
		}
		public string Cable_Percentage_Opening
		{
			get { return "Cable Percentage Opening"; }
		}
		public string Diffuser_Percentage_Opening
		{
			get { return "Diffuser Pecentage Opening"; }
		}
		/// <summary>
		/// Cooling Capacity, Supply Temperature, Thermostat Temperature and Flowrate carry no
		/// equipment name in the text, so on their own they do not say which unit they describe.
		/// </summary>
		public string SupCooler_Cooling_Capacity
		{
			get { return "Cooling Capacity"; }
		}
		public string Estimated_SupplementalCooler_Cooling_Capacity
		{
			get { return "Estimated Suppplemental Cooler cooling capacity"; }
		}
		public string SupCooler_Supply_Temperature
		{
			get { return "Supply Temperature"; }
		}
		public string SupCooler_Thermostat_Temperature
		{
			get { return "Thermostat Temperature"; }
		}
		public string SupCooler_Flowrate
		{
			get { return "Flowrate"; }
		}
		/// <summary>
		/// From here the returned text equals the property name with no spaces; Power matches the
		/// quantity name the power view passes to the units lookup.
		/// </summary>
		public string VolumeFlowRate
		{
			get { return "VolumeFlowRate"; }
		}
		public string CoolingCapacity
		{
			get { return "CoolingCapacity"; }
		}
		public string Power
		{
			get { return "Power"; }
		}
		public string Area
		{
			get { return "Area"; }
		}
		public string Pressure
		{
			get { return "Pressure"; }
		}
		public string PercentOpenArea
		{
			get { return "PercentOpenArea"; }
		}
		public string View_CPV_Summary
		{
			get { return "View CPV Summary"; }
		}
		/// <summary>
		/// Lower-case name, but the label is capitalised as Coil On.
		/// </summary>
		public string isCoilOn
		{
			get { return "Coil On"; }
		}
	}
}
