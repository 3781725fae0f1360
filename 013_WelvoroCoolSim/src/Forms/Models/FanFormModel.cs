/*
 * Backs a dialog that edits the fan list of an energy-results object as a DataTable with the
 * columns Sr. No., Qty, Power/Fan and MaxCFM/Fan. Load takes the EnergyResultsComm stored under
 * SelectedFan and adds one blank fan entry if there are none. It then fills the table with power
 * in the preferred PowerRate unit and fires UpdateAndShowDialog. Later view commands resize the
 * table, convert the Power/Fan column between hp and kw, or write all rows back with power in kw.
 * Only Power/Fan is unit-converted; Qty and MaxCFM/Fan pass through as stored.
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
using System.Linq;


namespace Welvoro.CoolSim.Forms.Models
{
    public class FanFormModel : ModelBase
    {
        #region Fields

        Crac m_crac;
        /// <summary>
        /// Selected energy results whose FanFormData is read and replaced; assigned only in Load.
        /// </summary>
        EnergyResultsComm m_energy;
        DataTable m_fanData;
        /// <summary>
        /// m_funit is the power unit shown now; m_lastFUnit is the unit shown before the last
        /// change and is the source unit for conversions.
        /// </summary>
        FanUnit m_funit = FanUnit.KW;
        FanUnit m_lastFUnit = FanUnit.KW;

        private enum FanUnit
        {
            HP,
            KW,
        }
        #endregion

        #region Constructors

        public FanFormModel(ICommContext context)
			: base(context)
		{
			var uwc = new UseWaitingCursor();
			uwc.StopWaiting(context);
		}

		#endregion

        #region Methods
        /// <summary>
        /// Throws unless the context item is an EnergyResultsComm. InitializeFanFormData runs
        /// first, so the table gets at least one row and the dialog is shown.
        /// </summary>
        public override void Load()
        {
            object chilledWaterIn = Context.GetDataItem("SelectedFan");
            if(chilledWaterIn is Welvoro.CoolSim.Comms.EnergyResultsComm)
                m_energy = chilledWaterIn as Welvoro.CoolSim.Comms.EnergyResultsComm;

            if (m_energy == null)
                throw new Exception("Invalid Input Data");

            this.InitializeFanFormData();
            this.populateData();

        }

        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            try
            {
                if (args.CommandName == "UpdateRowCount")
                    this.updateRowCount(args.Data);
                else if (args.CommandName == "UpdateData")
                    this.applyData();
                else if (args.CommandName == "RestoreData")
                    this.restoreData();
                else if (args.CommandName == "UpdateFanUnit")
                  this.updateFanUnit(args.Data);
            }
            catch (Exception ex)
            {
                ((Welvoro.Comm.Extensions.MessageLibrary)CoolSimApplication["Messages"]).AddException(ex, Context);
            }
        }

        /// <summary>
        /// Exact, case-sensitive match: "hp" gives HP, and anything else, including "kw", "kW" or
        /// null, gives KW.
        /// </summary>
        FanUnit getFanUnitEnum(string unitString)
        {
            FanUnit unit;

            if (unitString == "hp")
                unit = FanUnit.HP;
            else if (unitString == "kw")
                unit = FanUnit.KW;
            else
                unit = FanUnit.KW;

            return unit;
        }

        string getFanUnitString(FanUnit unit)
        {
            string unitString;
            switch (unit)
            {
                case FanUnit.HP:
                    unitString = "hp";
                    break;
                case FanUnit.KW:
                    unitString = "kw";
                    break;
                default:
                    unitString = "";
                    break;
            }
            return unitString;
        }

        /// <summary>
        /// Trims rows from the end or appends zero-valued rows to reach RowCount, then stores the
        /// final count in m_energy.m_noOfFanCurves; the three zeros cover Qty, Power/Fan and
        /// MaxCFM/Fan.
        /// </summary>
        void updateRowCount(Dictionary<string, object> data)
        {
            if (data.ContainsKey("RowCount") == false ||
                data["RowCount"] is int == false)
                return;
            int rowCount;

            rowCount = (int)data["RowCount"];    
                           
            if (rowCount < m_fanData.Rows.Count)
            {
                this.setMaxRowCount(rowCount);
            }
            else 
            {                            
                List<double> rowData = new List<double>();
                rowData.Add(0);
                rowData.Add(0);
                rowData.Add(0);
                int numRowsToAdd = rowCount - m_fanData.Rows.Count;
                for (int index = 0; index < numRowsToAdd; index++)
                    addNewRow(rowData, m_fanData, true);
            }
            m_energy.m_noOfFanCurves = m_fanData.Rows.Count;            
        }

        /// <summary>
        /// Exceptions here are not wrapped and reach Load's caller unchanged. loadFanData copies
        /// every item unconditionally, so the default item from InitializeFanFormData makes the
        /// dialog show.
        /// </summary>
        private void populateData()
        {
            m_fanData = new DataTable();

            m_fanData.Columns.Add("Sr. No.");
            m_fanData.Columns.Add("Qty");
            m_fanData.Columns.Add("Power/Fan");
            m_fanData.Columns.Add("MaxCFM/Fan");

            m_funit = FanUnit.KW;
            string cspFunit = CoolSimApplication.GetPreferredUnitsForQuantity("PowerRate", Context);
            m_funit = getFanUnitEnum(cspFunit);


            loadFanData(m_fanData, true);


            if (m_fanData.Rows.Count > 0)
            {
                Dictionary<string, object> data = new Dictionary<string, object>() { { "DataTable", m_fanData } , {"FanUnit" , getFanUnitString(m_funit)}};
                CommandEventArgs cea = this.CreateCommandEventArgs("UpdateAndShowDialog", data);
                this.FireModelPropertyChanged(this, cea);
            }
        }

        /// <summary>
        /// Rows are numbered from 1. Only Power/Fan is converted, to the preferred PowerRate unit;
        /// Qty and MaxCFM/Fan are copied from their Value properties.
        /// </summary>
        void loadFanData(DataTable dataTable, bool convertToPreferredUnit)
        {
            string pu = this.CoolSimApplication.GetPreferredUnitsForQuantity("PowerRate", Context);

            dataTable.Rows.Clear();

            FanFormData dataContainer = m_energy.FanFormData;
            for (int index = 0; index < dataContainer.GetNumDataItems(); index++)
            {
                   
                DataGridViewRow dataRow = new DataGridViewRow();
                dataTable.Rows.Add(dataRow);
                FanFormDataItem nextItem = dataContainer.GetItem(index);
                dataTable.Rows[index][0] = index + 1;
                dataTable.Rows[index][1] = nextItem.Qty.Value;
                dataTable.Rows[index][2] = nextItem.PowerPerFan.GetValueInUnits(pu);
                dataTable.Rows[index][3] = nextItem.MaxCFMPerFan.Value;
                    
            }
        }

        /// <summary>
        /// The row number is Rows.Count + 1. The row is added only after all cells are set, and any
        /// exception is swallowed, leaving the table unchanged.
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
                    dr[index + 1] = this.GetDisplayStringForUnits(enteredValue, "PowerRate", getFanUnitString(m_lastFUnit), getFanUnitString(m_funit));

                }

                dataTable.Rows.Add(dr);
                
            }
            catch
            {
            }
        }

        /// <summary>
        /// Removes rows from the end until count rows remain, keeping row numbers contiguous.
        /// </summary>
        void setMaxRowCount(int count)
        {
            int noOfRows = m_fanData.Rows.Count - count;
            for (int index = 0; index < noOfRows; index++)
            {
                DataRow dr = m_fanData.Rows[m_fanData.Rows.Count -1];
                m_fanData.Rows.Remove(dr);
            }
        }

        /// <summary>
        /// Saves the old unit, switches to the requested one and converts Power/Fan from old to
        /// new; e.g. kw to hp converts each cell from "kw" to "hp". Requests without a string
        /// FanUnit are ignored.
        /// </summary>
        void updateFanUnit(Dictionary<string, object> data)
        {
            if (data.ContainsKey("FanUnit") == true && data["FanUnit"] is string == true)
            {
                string flowRateUnit = Convert.ToString(data["FanUnit"]);
                m_lastFUnit = m_funit;
                m_funit = getFanUnitEnum(flowRateUnit);
                updateFlowRateData();
            }
        }
        /// <summary>
        /// Converts column 2, Power/Fan, in place; a failing cell ends the loop, with earlier rows
        /// already converted.
        /// </summary>
        void updateFlowRateData()
        {
            try
            {
                for (int i = 0; i < m_fanData.Rows.Count; i++)
                {
                    double value = this.GetDisplayStringForUnits(Convert.ToDouble(m_fanData.Rows[i][2]), "PowerRate", getFanUnitString(m_lastFUnit), getFanUnitString(m_funit));
                    m_fanData.Rows[i][2] = value;
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Converts each row's power to kw, keeps Qty and MaxCFM/Fan as plain numbers, and collects
        /// TripletComm values (X quantity, Y power, Z airflow) before clearing FanFormData. A bad
        /// cell therefore throws before the stored list changes. Errors are rethrown with an
        /// "Invalid Input data." prefix for HandleCommandEvent to report.
        /// </summary>
        void applyData()
        {
            try
            {
                List<TripletComm> data = new List<TripletComm>();

                for (int row = 0; row < m_fanData.Rows.Count; row++)
                {
                    double quantity = Convert.ToDouble(m_fanData.Rows[row][1]);
                    double powerKw = this.GetDisplayStringForUnits(Convert.ToDouble(m_fanData.Rows[row][2]), "PowerRate", getFanUnitString(m_funit), getFanUnitString(FanUnit.KW));
                    double maxAirflow = Convert.ToDouble(m_fanData.Rows[row][3]);
                    TripletComm fc = new TripletComm(quantity, powerKw, maxAirflow);

                    data.Add(fc);
                }

                m_energy.FanFormData.ClearAllData();
                foreach (TripletComm fc in data)
                {
                    FanFormDataItem item = new FanFormDataItem();
                    item.Qty.Value = fc.X.Value;
                    item.PowerPerFan.PreferredUnits = "kw";
                    item.PowerPerFan.Quantity = "PowerRate";
                    item.PowerPerFan.Value = fc.Y.Value;
                    item.MaxCFMPerFan.Value = fc.Z.Value;
                    m_energy.FanFormData.AddDataItem(item);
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
        /// Only when the list is empty, adds a single fan item tagged kw for PowerRate; its values
        /// are left at their defaults.
        /// </summary>
        public void InitializeFanFormData()
            {
            if(m_energy.FanFormData.FanFormDataItems.Count == 0)
            {
                m_energy.FanFormData.ClearAllData();

                for (int index = 0; index < 1; index++)
                {
                    FanFormDataItem item = new FanFormDataItem();
                    item.PowerPerFan.Quantity = "PowerRate";
                    item.PowerPerFan.PreferredUnits = "kw";
                    m_energy.FanFormData.AddDataItem(item);
                }
            }
        }
		#endregion

		#region Nested Types
		/// <summary>
		/// Used by the constructor only to fire the end-long-operation event for the context.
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
