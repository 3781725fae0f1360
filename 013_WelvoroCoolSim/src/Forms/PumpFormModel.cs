/*
 * Edits the pump list of the energy results held in the context as a four-column table. Load takes
 * the "SelectedENERGY" item, seeds one empty pump if there are none, copies the pumps into
 * m_pumpData with power in the preferred PowerRate units, and sends the table to the view in an
 * "UpdateAndShowDialog" event. The view then sends commands through HandleCommandEvent to resize
 * the table, switch the power unit or write the rows back, and power is stored back in kw. Load
 * must run before any command, because every command works on the table that Load builds.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Welvoro.Comm;
using Welvoro.CoolSim.Forms.Models;
using System.Windows.Forms;
using System.Data;
using Welvoro.Comm.Commands;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Base;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.Comm.Context;
using Welvoro.Graphics;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Extensions;

namespace Welvoro.CoolSim.Forms
{
    /// <summary>
    /// Model of the pump form.
    /// </summary>
    public class PumpFormModel : Welvoro.CoolSim.Forms.Models.ModelBase
    {
        #region inner class

        /// <summary>
        /// Exposes the base view spec's fireEndLongOperationEvent through a public method, so the
        /// model can end the long-operation state for a context.
        /// </summary>
        private class UseWaitingCursor : StandardFormViewSpec
        {
            public void StopWaiting(ICommContext context)
            {
                this.fireEndLongOperationEvent(context);
            }
        } 
		
		#endregion

        #region private variables

        /// <summary>
        /// Energy results taken from the context by Load. Its PumpFormData fills the table and is
        /// rewritten by applyData.
        /// </summary>
        private EnergyResultsComm m_energy;
        private DataTable m_pumpData;
        
		#endregion

        private enum PumpUnit
        {
            /// <summary>Horse power</summary>
            HP,
            /// <summary>Kilo wattage.</summary>
            KW
        }

        /// <summary>
        /// Unit that the Power/Pump column shows now. m_lastFUnit holds the unit from before the
        /// last switch, so updateFlowRateData knows what to convert from. Both start at KW.
        /// </summary>
        private PumpUnit m_funit = PumpUnit.KW;
        private PumpUnit m_lastFUnit = PumpUnit.KW;

        #region public properties

        #endregion
        #region constructors
        /// <summary>
        /// Constructor...
        /// </summary>
        /// <param name="context"></param>
        public PumpFormModel(ICommContext context)
            : base(context)
        {
            (new UseWaitingCursor()).StopWaiting(context);
        }  

        #endregion
        #region Base Class implementation

        /// <summary>
        /// Initialize the model so that it has all the data it needs to drive the PumpForm.
        /// </summary>
        public override void Load()
        {
            object input = Context.GetDataItem("SelectedENERGY");
            if (input is EnergyResultsComm)
            {
                m_energy = input as EnergyResultsComm;
            }
            // Load throws unless the context item is an EnergyResultsComm. On a repeated Load, a
            // non-matching item keeps the earlier m_energy and does not throw.
            if (m_energy == null)
            {
                throw new Exception("Invalid Input Data");
            }

            // Seeding runs before populateData, so the table gets at least one row and the dialog
            // event fires.
            InitializePumpFormData();

            this.populateData();
        }

        /// <summary>
        /// Dispatches view commands by name, and unknown names do nothing. An exception from any
        /// handler goes to the application's "Messages" library with the context and is not passed
        /// on to the view.
        /// </summary>
        public override void HandleCommandEvent(Forms.Controllers.IView sender, CommandEventArgs args)
        {
            try
            {
                if (args.CommandName == "UpdateRowCount")
                {
                    this.updateRowCount(args.Data);
                }
                else if (args.CommandName == "UpdateData")
                {
                    this.applyData();
                }
                else if (args.CommandName == "RestoreData")
                {
                    this.restoreData();
                }
                else if(args.CommandName == "UpdatePumpUnit")
                {
                    updatePumpUnit(args.Data);
                }
            }
            catch (Exception e)
            {
                ((MessageLibrary)CoolSimApplication["Messages"]).AddException(e, Context);
            }
        }
        #endregion

        #region Private Functions
        /// <summary>
        /// Only the exact lowercase "hp" maps to HP. "kw", other casings, any other string and null
        /// all give KW.
        /// </summary>
        private PumpUnit getPumpUnitEnum(string unitString)
        {
            switch(unitString)
            {
                case "hp":
                    return PumpUnit.HP;
                case "kw":
                    return PumpUnit.KW;
                default:
                    return PumpUnit.KW;
            }
        }
        private string getPumpUnitString(PumpUnit unit)
        {
            switch (unit)
            {
                case PumpUnit.HP:
                    return "hp";
                case PumpUnit.KW:
                    return "kw";
                default:
                    return "";
            }
        }
        /// <summary>
        /// Resizes the table to data["RowCount"], and ignores the request when the key is missing
        /// or is not an Int32. A smaller count trims rows from the end and a larger one appends
        /// zero rows; e.g. 2 rows with RowCount 5 appends rows numbered 3, 4 and 5. The resulting
        /// count is written to m_energy.m_noOfFanCurves.
        /// </summary>
        private void updateRowCount(Dictionary<string, object> data)
        {
            if (data.ContainsKey("RowCount") == false || (data["RowCount"] is Int32) == false)
            {
                return;
            }
            int rowCount = (Int32)data["RowCount"];
            if (rowCount < m_pumpData.Rows.Count)
            {
                setMaxRowCount(rowCount);
            }
            else
            {
                int remainder = rowCount - m_pumpData.Rows.Count;
                for (int i = 0; i < remainder; i++)
                {
                    List<double> newRow = new List<double>() { 0.0, 0.0, 0.0 };
                    addNewRow(newRow, m_pumpData, true);
                }
            }
            m_energy.m_noOfFanCurves = m_pumpData.Rows.Count;
        }

        

        /// <summary>
        /// Rebuilds m_pumpData from scratch and takes the display unit from the preferred PowerRate
        /// units. It notifies the view with the table and the unit string only when at least one
        /// row was loaded.
        /// </summary>
        private void populateData()
        {
            m_pumpData = new DataTable();
            m_pumpData.Columns.Add("Sr. No.");
            m_pumpData.Columns.Add("Qty");      
            m_pumpData.Columns.Add("Power/Pump");
            m_pumpData.Columns.Add("MaxGPM/Pump");
           
            m_funit = PumpUnit.KW;

            string powerRateUnitString = CoolSimApplication.GetPreferredUnitsForQuantity("PowerRate", Context);

            m_funit = getPumpUnitEnum(powerRateUnitString);           

            loadPumpData(m_pumpData, true);           

            if (m_pumpData.Rows.Count > 0)
            {
                Dictionary<string, object> newData = new Dictionary<string, object>(){{"DataTable", m_pumpData},
                                                                                          {"PumpUnit", getPumpUnitString(m_funit)}};
                CommandEventArgs args = CreateCommandEventArgs("UpdateAndShowDialog", newData);
                FireModelPropertyChanged(this, args);

            }
        }

        /// <summary>
        /// Fills column 0 with the 1-based number and column 2 with power in the preferred
        /// PowerRate unit string as returned. With a preference of "hp", the column therefore shows
        /// hp, which matches m_funit.
        /// </summary>
        private void loadPumpData(DataTable dataTable, bool convertToPreferredUnit)
        {
            string powerRateUnitString = CoolSimApplication.GetPreferredUnitsForQuantity("PowerRate", Context);

            // Clearing first keeps row index i equal to item index i, which the indexed writes
            // below rely on.
            dataTable.Rows.Clear();
            PumpFormData pumpData = m_energy.PumpFormData;
            for (int i = 0; i < pumpData.GetNumDataItems(); i++)
            {
                DataGridViewRow row = new DataGridViewRow();
                dataTable.Rows.Add(row);
                PumpFormDataItem item = pumpData.GetItem(i);
                dataTable.Rows[i][0] = i + 1;
                dataTable.Rows[i][1] = item.Qty.Value;                 
                dataTable.Rows[i][2] = item.PowerPerPump.GetValueInUnits(powerRateUnitString);
                dataTable.Rows[i][3] = item.MaxGPMPerPump.Value;
            }
        }

        /// <summary>
        /// Builds a row numbered one past the current count and fills columns 1 to 3 from rowData,
        /// passing each value through the PowerRate conversion from m_lastFUnit to m_funit. If any
        /// step throws, the row is not added.
        /// </summary>
        private void addNewRow(List<double> rowData, DataTable dataTable, bool convertToPrefferedUnit)
        {
            DataRow newRow = dataTable.NewRow();
            try
            {
                for (int i = 0; i < rowData.Count; i++)
                {
                    if (i == 0)
                        newRow[i] = (dataTable.Rows.Count + 1);   //Display as 1,2,3 ..
                    double newVal = Convert.ToDouble(rowData[i]);
                    newRow[i + 1] = this.GetDisplayStringForUnits(newVal, "PowerRate",
                                                             getPumpUnitString(m_lastFUnit), getPumpUnitString(m_funit));                    
                }
                dataTable.Rows.Add(newRow);
            }
            catch
            {

            }
        }

        /// <summary>
        /// Removes rows from the end until count remain; e.g. 5 rows with count 2 removes rows 5, 4
        /// and 3 in that order.
        /// </summary>
        private void setMaxRowCount(int count)
        {
            int remainder = m_pumpData.Rows.Count - count;
            for (int i = 0; i < remainder; i++)
            {
                DataRow lastRow = m_pumpData.Rows[m_pumpData.Rows.Count - 1];
                m_pumpData.Rows.Remove(lastRow);
            }
        }

        /// <summary>
        /// Ignores the request unless data["PumpUnit"] is a string. The old unit is recorded before
        /// the switch because updateFlowRateData uses it as the conversion source.
        /// </summary>
        private void updatePumpUnit(Dictionary<string, object> data)
        {
            if ((data.ContainsKey("PumpUnit") == false) || ((data["PumpUnit"] is String) == false)) 
            {
                return;
            }
            string pumpUnit = Convert.ToString(data["PumpUnit"]);
            m_lastFUnit = m_funit;
            m_funit = getPumpUnitEnum(pumpUnit);
            updateFlowRateData();
        }

        /// <summary>
        /// Converts only the Power/Pump column in place, from m_lastFUnit to m_funit. Picking the
        /// same unit again passes identical from and to strings. If a row throws, later rows are
        /// skipped and the earlier ones stay converted.
        /// </summary>
        private void updateFlowRateData()
        {
           
                try
                {
                    for (int i = 0; i < m_pumpData.Rows.Count; i++)
                    {
                        double converted = this.GetDisplayStringForUnits(Convert.ToDouble(m_pumpData.Rows[i][2]), "PowerRate",
                                                             getPumpUnitString(m_lastFUnit), getPumpUnitString(m_funit)); 
                        
                        m_pumpData.Rows[i][2] = converted;
                    }
                }
                catch
                {

                }
        }

        /// <summary>
        /// Builds all triplets before clearing PumpFormData, so a row that fails to parse throws
        /// before anything is cleared and the stored pumps stay unchanged. Power goes from the
        /// display unit back to kw, and each item is saved with kw preferred units and the
        /// PowerRate quantity.
        /// </summary>
        private void applyData()
        {
            try
            {
                List<TripletComm> myData = new List<TripletComm>();
                for (int i = 0; i < m_pumpData.Rows.Count; i++)
                {
                    double q = Convert.ToDouble(m_pumpData.Rows[i][1]);
                    double r = this.GetDisplayStringForUnits(Convert.ToDouble(m_pumpData.Rows[i][2]), "PowerRate",
                                                             getPumpUnitString(m_funit), getPumpUnitString(PumpUnit.KW));
                    double v = Convert.ToDouble(m_pumpData.Rows[i][3]);       
                    TripletComm triplet = new TripletComm(q, r, v);
                    myData.Add(triplet);
                }

                m_energy.PumpFormData.ClearAllData();

                foreach (TripletComm data in myData)
                {
                    PumpFormDataItem item = new PumpFormDataItem();
                    item.Qty.Value = data.X.Value;
                    item.PowerPerPump.PreferredUnits = "kw";
                    item.PowerPerPump.Quantity = "PowerRate";
                    item.PowerPerPump.Value = data.Y.Value;
                    item.MaxGPMPerPump.Value = data.Z.Value;        
                    m_energy.PumpFormData.AddDataItem(item);
                }
                
            }
            catch (Exception e)
            {
                throw new Exception("Invalid Input data.\n" + e.Message);
            }
        }

        private void restoreData()
        {
        }

        /// <summary>
        /// Seeds a single empty kw pump item only when the energy has none. Existing items are left
        /// untouched.
        /// </summary>
        public void InitializePumpFormData()
        {
            //clear all data...
             if (m_energy.PumpFormData.PumpFormDataItems.Count == 0)
             {
                 m_energy.PumpFormData.ClearAllData();
                 for (int i = 0; i < 1; i++)
                 {
                     PumpFormDataItem item = new PumpFormDataItem();
                     item.PowerPerPump.Quantity = "PowerRate";
                     item.PowerPerPump.PreferredUnits = "kw";
                     m_energy.PumpFormData.AddDataItem(item);
                 }
             }             
         }
        #endregion
    }
}
