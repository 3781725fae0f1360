/*
 * Lets the user view and edit a pump's part-load coefficients as a table. Load takes the selected
 * pump from the context, seeds four default coefficients if it has none, and sends a two-column
 * DataTable to the view. On UpdateData the rows of that same table instance are parsed back and
 * replace the pump's coefficients.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Context;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.Comm.Commands;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;
using System.Data;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Forms.Models
{
    public class PumpPartLoadCoefficientsTableModel : ModelBase
    {
        private Pump m_pump;   
        /// <summary>
        /// Created by populateData and read by applyData, so UpdateData before Load fails, and the
        /// error is shown in a message box.
        /// </summary>
        private DataTable m_pumpCoefficientsData;

        public PumpPartLoadCoefficientsTableModel(ICommContext context) : base(context)
        {
        }

        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            // Every exception from apply or restore is reported to the user in a message box.
            try
            {
                // The two command checks are independent; any other command name does nothing.
                if (args.CommandName == "UpdateData")
                {
                    applyData();
                }

                if (args.CommandName == "RestoreData")
                {
                    restoreData();
                }
            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message);
            }
        }

        public override void Load()
        {
            // A selection that is not a Pump leaves m_pump as before; only a model with no pump
            // yet throws.
            object comm = Context.GetDataItem("SelectedPump");
            if (comm is Pump)
            {
                m_pump = comm as Pump;
            }

            if (m_pump is null)
            {
                throw new Exception("Invalid Input Data");
            }
            InitializePumpCoefficientsData();
            populateData();
        }

        private void InitializePumpCoefficientsData()
        {
            // Seeding happens only when the pump has no items, so existing coefficients are left
            // as they are, even if there are fewer or more than four.
            if(m_pump.PumpCoefficientsData.ChillerCoefficientsDataItems.Count == 0)
            {
                m_pump.PumpCoefficientsData.ClearAllData();
                for (int i = 0; i < 4; i++)
                {
                    ChillerCoefficientsDataItem dataItemSource = new ChillerCoefficientsDataItem();
                    m_pump.PumpCoefficientsData.AddDataItem(dataItemSource);
                }
                m_pump.PumpCoefficientsData.GetItem(0).CoefficientsVal.Value = 0.0015;
                m_pump.PumpCoefficientsData.GetItem(1).CoefficientsVal.Value = 0.0052;
                m_pump.PumpCoefficientsData.GetItem(2).CoefficientsVal.Value = 1.1086;
                m_pump.PumpCoefficientsData.GetItem(3).CoefficientsVal.Value = -0.1164;
            }
        }

        private void populateData()
        {
            try
            {
                m_pumpCoefficientsData = new DataTable();
                m_pumpCoefficientsData.Columns.Add("Sr. No.");
                m_pumpCoefficientsData.Columns.Add("Coefficients");
                loadPumpCoefficientsData(m_pumpCoefficientsData);
                Dictionary<string, object> data = new Dictionary<string, object>
                    {
                        { "DataTable", m_pumpCoefficientsData}
                    };
                var commandArgs = CreateCommandEventArgs("UpdateAndShowDialog", data);
                FireModelPropertyChanged(this, commandArgs);
            }
            catch (Exception e)
            {
                throw new Exception
                    ("Error initiating Pump coefficients\n" + e.Message);
            }
        }

        private void loadPumpCoefficientsData(DataTable dataTable)
        {
            // Row i holds item i and is numbered from 1, so four items give rows 1 to 4. The cells
            // of each added row are then overwritten by index.
            dataTable.Rows.Clear();

            ChillerCoefficientsData chillerCoefficientsDataArray = m_pump.PumpCoefficientsData;
            for (int i = 0; i < chillerCoefficientsDataArray.GetNumDataItems(); i++)
            {
                DataGridViewRow r = new DataGridViewRow();
                dataTable.Rows.Add(r);

                ChillerCoefficientsDataItem dataItem = chillerCoefficientsDataArray.GetItem(i);
                dataTable.Rows[i][0] = i + 1;
                dataTable.Rows[i][1] = dataItem.CoefficientsVal.Value;
            }
        }

        private void applyData()
        {
            try
            {
                List<PairComm> coefficients = new List<PairComm>();
                for (int i = 0; i < m_pumpCoefficientsData.Rows.Count; ++i)
                {
                    // Only the first member of the pair is used later; the 0.0 is never read here.
                    PairComm pair = new PairComm
                        (Convert.ToDouble(m_pumpCoefficientsData.Rows[i][1]), 0.0);
                    coefficients.Add(pair);
                }
                m_pump.PumpCoefficientsData.ClearAllData();
                foreach (var item in coefficients)
                {
                    ChillerCoefficientsDataItem pumpCoefficientsItem = new ChillerCoefficientsDataItem();
                    pumpCoefficientsItem.CoefficientsVal.Value = item.X.Value;
                    m_pump.PumpCoefficientsData.AddDataItem(pumpCoefficientsItem);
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
    }
}
