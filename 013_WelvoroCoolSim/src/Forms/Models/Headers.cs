/*
 * Builds column captions for the editor's data grids, appending to most captions the unit the
 * application currently prefers for the quantity shown. The context given at construction is kept
 * and queried on every read, so each unit-bearing getter makes a fresh
 * GetPreferredUnitsForQuantity call and nothing is cached. A changed unit preference therefore
 * appears at the next read. Captions without a unit are fixed literals and never touch the
 * context.
 */
using System;

namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// Has no access modifier, so it is internal and usable only within its own assembly.
    /// </summary>
    class Headers
    {
        /// <summary>
        /// The only state, never reassigned after construction; every unit-bearing caption
        /// dereferences it and its CurrentMainApplication, so a null here surfaces as a
        /// NullReferenceException only when such a caption is read, not in the constructor.
        /// </summary>
        private Welvoro.Comm.Context.ICommContext m_context;

        /// <summary>
        /// Stores the context without checking it, so constructing with null succeeds.
        /// </summary>
        public Headers(Welvoro.Comm.Context.ICommContext context)
        {
            m_context = context;
        }

        /// <summary>
        /// Each unit caption joins a label, the returned unit text and a closing parenthesis: if
        /// the call returns "kW" for "CoolingCapacity", this yields "Cooling Capacity (kW)". The
        /// quantity key is a plain string literal, so the compiler does not check its spelling.
        /// </summary>
        public String CRACCoolingCapacityHeader { get { return "Cooling Capacity (" + m_context.CurrentMainApplication.GetPreferredUnitsForQuantity("CoolingCapacity", m_context) + ")"; } }
        /// <summary>
        /// Drop, rise and DeltaT captions ask for RelativeTemperature rather than Temperature,
        /// since a temperature difference converts between scales without the offset an absolute
        /// reading needs; supply and thermostat captions use Temperature.
        /// </summary>
        public String CRACTemperatureDropHeader { get { return "Temperature Drop (" + m_context.CurrentMainApplication.GetPreferredUnitsForQuantity("RelativeTemperature", m_context) + ")"; } }
        public String CRACPerfomanceDataHeader { get { return "Performance Data"; } }
        public String CRACSupplyTemperatureHeader { get { return "Supply Temperature (" + m_context.CurrentMainApplication.GetPreferredUnitsForQuantity("Temperature", m_context) + ")"; } }
        public String CRACThermostatTemperatureHeader { get { return "Thermostat Temperature (" + m_context.CurrentMainApplication.GetPreferredUnitsForQuantity("Temperature", m_context) + ")"; } }
        public String CRACFlowRateHeader { get { return "Flow Rate (" + m_context.CurrentMainApplication.GetPreferredUnitsForQuantity("VolumeFlowRate", m_context) + ")"; } }
        public String CRACVFDDataHeader { get { return "VFD Data"; } }
        /// <summary>
        /// The VelocityIO captions put no space before the parenthesis, so the unit follows "Air
        /// Flow Rate(" directly.
        /// </summary>
        public String VelocityIOAirFlowHeader { get { return "Air Flow Rate(" + m_context.CurrentMainApplication.GetPreferredUnitsForQuantity("VolumeFlowRate", m_context) + ")"; } }
        public String VelocityIOTemperatureHeader { get { return "Air Temperature(" + m_context.CurrentMainApplication.GetPreferredUnitsForQuantity("RelativeTemperature", m_context) + ")"; } }
        public String BafflePercentOpenAreaHeader { get { return "Percent Open Area"; } }
        public String BaffleAllowAirFlowHeader { get { return "Allow Air Flow Through Baffle"; } }
        public String GrillPercentOpenAreaHeader { get { return "Percent Open Area"; } }
        public String CableCutoutPercentOpenAreaHeader { get { return "Percent Open Area"; } }
        public String DiffuserPercentOpenAreaHeader { get { return "Diffuser Percent Open Area"; } }
        public String SupplementalCoolerCoolingCapacityHeader { get { return "Cooling Capacity (" + m_context.CurrentMainApplication.GetPreferredUnitsForQuantity("CoolingCapacity", m_context) + ")"; } }
        public String SupplementalCoolerTemperatureDropHeader { get { return "Temperature Drop (" + m_context.CurrentMainApplication.GetPreferredUnitsForQuantity("RelativeTemperature", m_context) + ")"; } }
        public String SupplementalCoolerSupplyTemperatureHeader { get { return "Supply Temperature (" + m_context.CurrentMainApplication.GetPreferredUnitsForQuantity("Temperature", m_context) + ")"; } }
        public String SupplementalCoolerThermostatTemperatureHeader { get { return "Thermostat Temperature (" + m_context.CurrentMainApplication.GetPreferredUnitsForQuantity("Temperature", m_context) + ")"; } }
        public String SupplementalCoolerFlowRateHeader { get { return "Flow Rate (" + m_context.CurrentMainApplication.GetPreferredUnitsForQuantity("VolumeFlowRate", m_context) + ")"; } }
        public String RackRowHeatLoadHeader { get { return "Heat Load (" + m_context.CurrentMainApplication.GetPreferredUnitsForQuantity("Power", m_context) + ")"; } }
        public String RackRowExpectedTemperatureRiseHeader { get { return "Expected Temperature Rise (" + m_context.CurrentMainApplication.GetPreferredUnitsForQuantity("RelativeTemperature", m_context) + ")"; } }
        public String RackRowFlowRatePerRackHeader { get { return "Flow Rate Per RACK (" + m_context.CurrentMainApplication.GetPreferredUnitsForQuantity("VolumeFlowRate", m_context) + ")"; } }
        public String RackrowFlowRateOverall { get { return "Flow Rate Overall (" + m_context.CurrentMainApplication.GetPreferredUnitsForQuantity("VolumeFlowRate", m_context) + ")"; } }
        public String PDUHeatLoadHeader { get { return "Heat Load (" + m_context.CurrentMainApplication.GetPreferredUnitsForQuantity("Power", m_context) + ")"; } }
        public String PDUFlowRateHeader { get { return "Flow Rate (" + m_context.CurrentMainApplication.GetPreferredUnitsForQuantity("VolumeFlowRate", m_context) + ")"; } }
        public String PDUDeltaTHeader { get { return "DeltaT (" + m_context.CurrentMainApplication.GetPreferredUnitsForQuantity("RelativeTemperature", m_context) + ")"; } }
        public String TilePercentOpenAreaPerTileHeader { get { return "Percent Open Area per TILE"; } }
        public String TilePercentOpenAreaOverallHeader { get { return "Tile Percent Open Area Overall"; } }
        public String CPV_AIRFLOW { get { return "Air Flow (" + m_context.CurrentMainApplication.GetPreferredUnitsForQuantity("VolumeFlowRate", m_context) + ")"; } }
        public String CPV_Supply_Temperature { get { return "Supply Temprature (" + m_context.CurrentMainApplication.GetPreferredUnitsForQuantity("Temperature", m_context) + ")"; } }
    }
}
