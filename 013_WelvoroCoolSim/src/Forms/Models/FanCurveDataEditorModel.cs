/*
 * Backs a dialog that edits a CRAC unit's fan curve as an editable DataTable, where each row is a
 * static-pressure and flow-rate point. Load takes the selected Crac from the context and seeds a
 * default eight-point curve if it has none. It then fills m_fanCurveData in the user's preferred
 * units and fires UpdateAndShowDialog with the table and the unit labels. Later commands from the
 * view resize the table, convert a column when the user picks another unit, or write the rows back
 * to the Crac in Pa and m3/s. The current and previous display units are kept in fields so each
 * conversion knows both its source and target unit.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Data;
using Welvoro.Comm;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;

using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Controllers;


namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// Keeps the selected Crac and the table between Load and later commands, so Load must succeed
    /// before HandleCommandEvent can do useful work.
    /// </summary>
    public class FanCurveDataEditorModel : ModelBase
    {
        #region Fields

        /// <summary>
        /// Selected CRAC whose FanCurveData is read and replaced; assigned only in Load, which
        /// throws if the context item is not a Crac.
        /// </summary>
        Crac m_crac;
        DataTable m_fanCurveData;
        /// <summary>
        /// m_punit and m_funit are the units the table shows now; m_lastPUnit and m_lastFUnit hold
        /// the units shown before the latest change and give the source unit for conversions.
        /// m_punit has no initializer, so it starts at PA, the first member.
        /// </summary>
        PressureJumpUnit m_punit;
        FlowRateUnit m_funit = FlowRateUnit.M3_S;
        PressureJumpUnit m_lastPUnit = PressureJumpUnit.PA;
        FlowRateUnit m_lastFUnit = FlowRateUnit.M3_S;

        /// <summary>
        /// Display units offered to the user; getPressureUnitEnum and getPressureUnitString map
        /// them to and from the unit labels passed to GetPreferredUnitsForQuantity and
        /// GetDisplayStringForUnits.
        /// </summary>
        private enum PressureJumpUnit
        {
            PA,
            MMHG,
            INH2O,
            LBF_IN2,
            LBF_FT2    
        }
        private enum FlowRateUnit
        {
            CFM,
            M3_S,
        }
        #endregion

        #region Constructors

        /// <summary>
        /// Creating the model ends the long-operation state for the context through a throwaway
        /// UseWaitingCursor.
        /// </summary>
        public FanCurveDataEditorModel(ICommContext context)
			: base(context)
		{
			var uwc = new UseWaitingCursor();
			uwc.StopWaiting(context);
		}

		#endregion

        #region Methods
        /// <summary>
        /// Order matters: InitializeFanCurveData needs m_crac and seeds data when the curve is
        /// empty, and populateData then builds the table from that data.
        /// </summary>
        public override void Load()
        {
            // Any context item that is not a Crac, null included, is not assigned, so the next
            // check throws.
            object chilledWaterIn = Context.GetDataItem("SelectedCRAC");
            if(chilledWaterIn is Welvoro.CoolSim.Comms.Crac)
                m_crac = chilledWaterIn as Welvoro.CoolSim.Comms.Crac;

            if (m_crac == null)
                throw new Exception("Invalid Input Data");

            this.InitializeFanCurveData();
            this.populateData();

        }

        /// <summary>
        /// Dispatches the view's commands by name; the RowCount, PressureJumpUnit and FlowRateUnit
        /// values are read from args.Data by the handlers.
        /// </summary>
        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            try
            {
                // Unknown command names are ignored. Any exception from a handler is reported
                // through the Messages service and not rethrown.
                if (args.CommandName == "UpdateRowCount")
                    this.updateRowCount(args.Data);
                else if (args.CommandName == "UpdateData")
                    this.applyData();
                else if (args.CommandName == "RestoreData")
                    this.restoreData();
                else if(args.CommandName == "UpdatePressureJumpUnit")
                  this.updatePressureJumpUnit(args.Data);
                else if (args.CommandName == "UpdateFlowRateUnit")
                    this.updateFlowRateUnit(args.Data);		
            }
            catch (Exception ex)
            {
                ((Welvoro.Comm.Extensions.MessageLibrary)CoolSimApplication["Messages"]).AddException(ex, Context);
            }
        }

        /// <summary>
        /// Maps a unit label to its enum by exact, case-sensitive match; any other label, null
        /// included, falls back to PA, so for example "kPa" is treated as Pa.
        /// </summary>
        PressureJumpUnit getPressureUnitEnum(string unitString)
        {
            PressureJumpUnit unit;
            switch (unitString)
            {
                case "Pa":
                    unit = PressureJumpUnit.PA;
                    break;
                case "mmHg":
                    unit = PressureJumpUnit.MMHG;
                    break;
                case "in H2O":
                    unit = PressureJumpUnit.INH2O;
                    break;
                case "lbf/in2":
                    unit = PressureJumpUnit.LBF_IN2;
                    break;
                case "lbf/ft2":
                    unit = PressureJumpUnit.LBF_FT2;
                    break;
                default:
                    unit = PressureJumpUnit.PA;
                    break;
            }
            return unit;
        }

        /// <summary>
        /// Only "cfm" selects CFM; "m3/s" and every other value give M3_S.
        /// </summary>
        FlowRateUnit getFlowRateUnitEnum(string unitString)
        {
            FlowRateUnit unit;

            if (unitString == "cfm")
                unit = FlowRateUnit.CFM;
            else if (unitString == "m3/s")
                unit = FlowRateUnit.M3_S;
            else
                unit = FlowRateUnit.M3_S;

            return unit;
        }

        /// <summary>
        /// Inverse of getPressureUnitEnum for every defined member, so a unit survives a round
        /// trip; an undefined value yields an empty string.
        /// </summary>
        string getPressureUnitString(PressureJumpUnit unit)
        {
            string unitString;
            switch (unit)
            {
                case PressureJumpUnit.PA:
                    unitString = "Pa";
                    break;
                case PressureJumpUnit.MMHG:
                    unitString = "mmHg";
                    break;
                case PressureJumpUnit.INH2O:
                    unitString = "in H2O";
                    break;
                case PressureJumpUnit.LBF_IN2:
                    unitString = "lbf/in2";
                    break;
                case PressureJumpUnit.LBF_FT2:
                    unitString = "lbf/ft2";
                    break;
                default:
                    unitString = "";
                    break;
            }
            return unitString;
        }

        /// <summary>
        /// Inverse of getFlowRateUnitEnum; an undefined value yields an empty string.
        /// </summary>
        string getFlowRateUnitString(FlowRateUnit unit)
        {
            string unitString;
            switch (unit)
            {
                case FlowRateUnit.CFM:
                    unitString = "cfm";
                    break;
                case FlowRateUnit.M3_S:
                    unitString = "m3/s";
                    break;
                default:
                    unitString = "";
                    break;
            }
            return unitString;
        }

        /// <summary>
        /// Resizes the table to the requested row count. A smaller count trims rows from the end;
        /// an equal or larger count appends zero-valued rows, e.g. 8 rows and RowCount 10 adds two
        /// rows numbered 9 and 10. Requests without an int RowCount are ignored, and the final row
        /// count is copied to m_crac.m_noOfFanCurves.
        /// </summary>
        void updateRowCount(Dictionary<string, object> data)
        {
            if (data.ContainsKey("RowCount") == false ||
                data["RowCount"] is int == false)
                return;
            int rowCount;

            rowCount = (int)data["RowCount"];    
                           
            if (rowCount < m_fanCurveData.Rows.Count)
            {
                this.setMaxRowCount(rowCount);
            }
            else 
            {                            
                // Two zeros, one for each data column; addNewRow fills in the row number itself.
                List<double> rowData = new List<double>();
                rowData.Add(0);
                rowData.Add(0);
                int numRowsToAdd = rowCount - m_fanCurveData.Rows.Count;
                for (int index = 0; index < numRowsToAdd; index++)
                    addNewRow(rowData, m_fanCurveData, true);
            }
            m_crac.m_noOfFanCurves = m_fanCurveData.Rows.Count;            
        }

        /// <summary>
        /// Rebuilds the table from scratch, so calling it again discards earlier edits. Display
        /// units come from the preferred units for Pressure and VolumeFlowRate. The dialog is asked
        /// to show only when the table has rows. Failures are rethrown with a prefixed message,
        /// which reaches Load's caller.
        /// </summary>
        private void populateData()
        {
            try
            {
                m_fanCurveData = new DataTable();

                m_fanCurveData.Columns.Add("Sr. No.");
                m_fanCurveData.Columns.Add("Static Pressure");
                m_fanCurveData.Columns.Add("Flow Rate");

                m_punit = PressureJumpUnit.PA;
                string cspPunit = CoolSimApplication.GetPreferredUnitsForQuantity("Pressure",Context);
                m_punit = getPressureUnitEnum(cspPunit);

                m_funit = FlowRateUnit.M3_S;
                string cspFunit = CoolSimApplication.GetPreferredUnitsForQuantity("VolumeFlowRate", Context);
                m_funit = getFlowRateUnitEnum(cspFunit);


                loadFanCurveData(m_fanCurveData, true);


                if (m_fanCurveData.Rows.Count > 0)
                {
                    Dictionary<string, object> data = new Dictionary<string, object>() { { "DataTable", m_fanCurveData } ,{"PressureJumpUnit" , getPressureUnitString(m_punit)},{"FlowRateUnit" , getFlowRateUnitString(m_funit)}};
                    CommandEventArgs cea = this.CreateCommandEventArgs("UpdateAndShowDialog", data);
                    this.FireModelPropertyChanged(this, cea);
                }
            }
            catch (Exception ex)
            {
                throw new Exception("Error initiating CRAC Fan Curve Data" + "\n" + ex.Message);
            }
        }

        /// <summary>
        /// Clears the table and copies each FanCurveData item as its row number (from 1), its
        /// pressure in the preferred Pressure unit and its flow rate in the preferred
        /// VolumeFlowRate unit.
        /// </summary>
        void loadFanCurveData(DataTable dataTable, bool convertToPreferredUnit)
        {
            string pu = this.CoolSimApplication.GetPreferredUnitsForQuantity("Pressure", Context);
            string fu = this.CoolSimApplication.GetPreferredUnitsForQuantity("VolumeFlowRate", Context);

            dataTable.Rows.Clear();
            // Items are copied only when AirFlowSpecificationMethod is 1; any other value leaves
            // the table empty, and populateData then shows no dialog.
            if (m_crac.AirFlowSpecificationMethod.Value == 1)
            {
                FanCurveData dataContainer = m_crac.FanCurveData;
                for (int index = 0; index < dataContainer.GetNumDataItems(); index++)
                {
                   
                    // A row is appended first so that Rows[index] exists; its cells are then
                    // overwritten by position.
                    DataGridViewRow dataRow = new DataGridViewRow();
                    dataTable.Rows.Add(dataRow);
                    FanCurveDataItem nextItem = dataContainer.GetItem(index);
                    dataTable.Rows[index][0] = index + 1;
                    dataTable.Rows[index][1] = nextItem.PressureJump.GetValueInUnits(pu);
                    dataTable.Rows[index][2] = nextItem.FlowRate.GetValueInUnits(fu);
                }
            }
        }

        /// <summary>
        /// Appends one row numbered Rows.Count + 1, with cells computed from rowData. The row is
        /// added only after every cell is set, so if any step throws, the exception is swallowed
        /// and the table is left unchanged.
        /// </summary>
        void addNewRow(List<double> rowData, DataTable dataTable, bool convertToPrefferedUnit)
        {
            DataRow dr = dataTable.NewRow();            
            try
            {
                for (int index = 0; index < rowData.Count; index++)
                {
                    if (index == 0)
                        dr[index] = dataTable.Rows.Count + 1;
                    double enteredValue = Convert.ToDouble(rowData[index]);
                    dr[index + 1] = this.GetDisplayStringForUnits(enteredValue, "Pressure", getPressureUnitString(m_lastPUnit), getPressureUnitString(m_punit));
                    
                }

                dataTable.Rows.Add(dr);
                
            }
            catch
            {
            }
        }

        /// <summary>
        /// Removes rows from the end until count rows remain; e.g. 8 rows and count 5 removes rows
        /// 8, 7 and 6, so row numbers stay contiguous.
        /// </summary>
        void setMaxRowCount(int count)
        {
            int noOfRows = m_fanCurveData.Rows.Count - count;
            for (int index = 0; index < noOfRows; index++)
            {
                DataRow dr = m_fanCurveData.Rows[m_fanCurveData.Rows.Count -1];
                m_fanCurveData.Rows.Remove(dr);
            }
        }

        /// <summary>
        /// Saves the old unit before switching so that updatePressureJumpData converts from
        /// m_lastPUnit to the new m_punit; e.g. Pa to mmHg converts every Static Pressure cell from
        /// "Pa" to "mmHg". Data without a string PressureJumpUnit is ignored.
        /// </summary>
        void updatePressureJumpUnit(Dictionary<string, object> data)
        {
            if (data.ContainsKey("PressureJumpUnit") == true && data["PressureJumpUnit"] is string == true)
            {
                string pressJumpUnit = Convert.ToString(data["PressureJumpUnit"]);
                m_lastPUnit = m_punit;
                m_punit = getPressureUnitEnum(pressJumpUnit);
                updatePressureJumpData();
            }
        }
        /// <summary>
        /// Same pattern for the Flow Rate column, using m_lastFUnit and m_funit.
        /// </summary>
        void updateFlowRateUnit(Dictionary<string, object> data)
        {
            if (data.ContainsKey("FlowRateUnit") == true && data["FlowRateUnit"] is string == true)
            {
                string flowRateUnit = Convert.ToString(data["FlowRateUnit"]);
                m_lastFUnit = m_funit;
                m_funit = getFlowRateUnitEnum(flowRateUnit);
                updateFlowRateData();
            }
        }
        /// <summary>
        /// Converts column 1 in place, row by row; if a cell fails to convert, earlier rows keep
        /// their new values and later rows keep their old ones.
        /// </summary>
        void updatePressureJumpData()
        {
            try
            {
                for (int i = 0; i < m_fanCurveData.Rows.Count; i++)
                {
                    
                    double value = this.GetDisplayStringForUnits(Convert.ToDouble(m_fanCurveData.Rows[i][1]), "Pressure", getPressureUnitString(m_lastPUnit), getPressureUnitString(m_punit));
                    m_fanCurveData.Rows[i][1] = value;
                }
            }
            catch
            {
            }
        }
        /// <summary>
        /// Converts column 2 in place from m_lastFUnit to m_funit, with the same stop-on-failure
        /// behaviour as the pressure column.
        /// </summary>
        void updateFlowRateData()
        {
            try
            {
                for (int i = 0; i < m_fanCurveData.Rows.Count; i++)
                {
                    double value = this.GetDisplayStringForUnits(Convert.ToDouble(m_fanCurveData.Rows[i][2]), "VolumeFlowRate", getFlowRateUnitString(m_lastFUnit), getFlowRateUnitString(m_funit));
                    m_fanCurveData.Rows[i][2] = value;
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Writes the table back to the Crac. Each row is converted from the current display units
        /// to Pa and m3/s and stored as a PairComm, with pressure in X and flow rate in Y. All rows
        /// are converted before ClearAllData, so an unparsable cell throws before the existing
        /// curve is touched. Errors are rethrown with an "Invalid Input data." prefix for
        /// HandleCommandEvent to report.
        /// </summary>
        void applyData()
        {
            try
            {
                List<PairComm> data = new List<PairComm>();

                for (int row = 0; row < m_fanCurveData.Rows.Count; row++)
                {
                    double pressure = this.GetDisplayStringForUnits(Convert.ToDouble(m_fanCurveData.Rows[row][1]), "Pressure", getPressureUnitString(m_punit), getPressureUnitString(PressureJumpUnit.PA));
                    double flowRate = this.GetDisplayStringForUnits(Convert.ToDouble(m_fanCurveData.Rows[row][2]), "VolumeFlowRate", getFlowRateUnitString(m_funit), getFlowRateUnitString(FlowRateUnit.M3_S));
                    PairComm fc = new PairComm(pressure, flowRate);

                    data.Add(fc);
                }

                m_crac.FanCurveData.ClearAllData();
                foreach (PairComm fc in data)
                {
                    // Each item is tagged with Pa and m3/s to match the units the values were just
                    // converted to.
                    FanCurveDataItem item = new FanCurveDataItem();
                    item.PressureJump.PreferredUnits = "Pa";
                    item.PressureJump.Quantity = "Pressure";
                    item.PressureJump.Value = fc.X.Value;
                    item.FlowRate.PreferredUnits = "m3/s";
                    item.FlowRate.Quantity = "VolumeFlowRate";
                    item.FlowRate.Value = fc.Y.Value;
                    m_crac.FanCurveData.AddDataItem(item);
                }
            }
            catch (Exception ex)
            {
                throw new Exception("Invalid Input data." + "\n" + ex.Message);
            }
        }

        void restoreData()
        {
        }

        /// <summary>
        /// Seeds a default curve only when the Crac has no items. It sets
        /// AirFlowSpecificationMethod to 1, adds eight items tagged Pa and m3/s, and then assigns
        /// eight points. Both branches use the same pressures, rising from 199.28 to 373.65 as flow
        /// rate falls. Frontflow units get the higher flow values, e.g. 2.2656 rather than 1.5104
        /// at the first point.
        /// </summary>
        public void InitializeFanCurveData()
            {
            if(m_crac.FanCurveData.FanCurveDataItems.Count == 0)
            {
                m_crac.AirFlowSpecificationMethod.Value = 1;
                 m_crac.FanCurveData.ClearAllData();

                for (int index = 0; index < 8; index++)
                {
                    FanCurveDataItem item = new FanCurveDataItem();
                    item.PressureJump.Quantity = "Pressure";
                    item.PressureJump.PreferredUnits = "Pa";
                    item.FlowRate.Quantity = "VolumeFlowRate";
                    item.FlowRate.PreferredUnits = "m3/s";
                    m_crac.FanCurveData.AddDataItem(item);
                }

                if (m_crac.Flow != Crac.FlowType.Frontflow)
                {
                    FanCurveDataItem item = m_crac.FanCurveData.GetItem(0);
                    item.PressureJump.Value = 199.28;
                    item.FlowRate.Value = 1.5104;
                    FanCurveDataItem item1 = m_crac.FanCurveData.GetItem(1);
                    item1.PressureJump.Value = 216.717;
                    item1.FlowRate.Value = 1.4632;
                    FanCurveDataItem item2 = m_crac.FanCurveData.GetItem(2);
                    item2.PressureJump.Value = 231.663;
                    item2.FlowRate.Value = 1.416;
                    FanCurveDataItem item3 = m_crac.FanCurveData.GetItem(3);
                    item3.PressureJump.Value = 249.1;
                    item3.FlowRate.Value = 1.3688;
                    FanCurveDataItem item4 = m_crac.FanCurveData.GetItem(4);
                    item4.PressureJump.Value = 266.537;
                    item4.FlowRate.Value = 1.2272;
                    FanCurveDataItem item5 = m_crac.FanCurveData.GetItem(5);
                    item5.PressureJump.Value = 281.483 ;
                    item5.FlowRate.Value = 0.944;
                    FanCurveDataItem item6 = m_crac.FanCurveData.GetItem(6);
                    item6.PressureJump.Value = 298.92;
                    item6.FlowRate.Value =  0.708;
                    FanCurveDataItem item7 = m_crac.FanCurveData.GetItem(7);
                    item7.PressureJump.Value = 373.65;
                    item7.FlowRate.Value = 0.472;
                }
                else
                {
                    FanCurveDataItem item = m_crac.FanCurveData.GetItem(0);
                    item.PressureJump.Value = 199.28;
                    item.FlowRate.Value = 2.2656;
                    FanCurveDataItem item1 = m_crac.FanCurveData.GetItem(1);
                    item1.PressureJump.Value = 216.717;
                    item1.FlowRate.Value = 2.124;
                    FanCurveDataItem item2 = m_crac.FanCurveData.GetItem(2);
                    item2.PressureJump.Value = 231.663;
                    item2.FlowRate.Value = 1.888;
                    FanCurveDataItem item3 = m_crac.FanCurveData.GetItem(3);
                    item3.PressureJump.Value = 249.1;
                    item3.FlowRate.Value = 1.5104;
                    FanCurveDataItem item4 = m_crac.FanCurveData.GetItem(4);
                    item4.PressureJump.Value = 266.537;
                    item4.FlowRate.Value = 1.3688;
                    FanCurveDataItem item5 = m_crac.FanCurveData.GetItem(5);
                    item5.PressureJump.Value = 281.483 ;
                    item5.FlowRate.Value = 1.18;
                    FanCurveDataItem item6 = m_crac.FanCurveData.GetItem(6);
                    item6.PressureJump.Value = 298.92;
                    item6.FlowRate.Value =  0.944;
                    FanCurveDataItem item7 = m_crac.FanCurveData.GetItem(7);
                    item7.PressureJump.Value = 373.65;
                    item7.FlowRate.Value = 0.708;
                }
            }
        }
		#endregion

		#region Nested Types
		/// <summary>
		/// Lets the model call fireEndLongOperationEvent from StandardFormViewSpec; StopWaiting
		/// passes the context through.
		/// </summary>
		private class UseWaitingCursor: StandardFormViewSpec
		{
			public void StopWaiting(ICommContext context)
			{
				fireEndLongOperationEvent(context);
			}
		}
		#endregion
    }
}
