/*
 * Edits the coefficients of the chiller stored under "SelectedChiller" in the shared context. Load
 * resets the chiller's coefficient list to six items and fills them with fixed presets chosen by
 * chiller type and condenser type. It then copies them into a two-column DataTable and fires
 * "UpdateAndShowDialog" with that table and a title. When the view sends "UpdateData", applyData
 * reads the table back and rebuilds the chiller's list in row order. Load must run first, since it
 * sets both fields that applyData uses.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using Welvoro.Comm;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.AtomLists;
using Welvoro.CoolSim.Comms;
using Welvoro.RSFLib;
using System.Data;

namespace Welvoro.CoolSim.Forms.Models
{
    public class ChillerCoeffiecientsTableModel : ModelBase
    {
        public ChillerCoeffiecientsTableModel(ICommContext context) : base(context) { }
        /// <summary>
        /// Set by Load from the context item. Every other method reads it without a null check, so
        /// they depend on Load having succeeded.
        /// </summary>
        private Chiller m_chiller;
        /// <summary>
        /// Created by populateData. If an "UpdateData" command arrives before Load, this is still
        /// null, and the resulting exception ends in the message box shown by HandleCommandEvent.
        /// </summary>
        private DataTable m_chillerCoefficientsData;
        #region <<<<<<<<<<<<<<<<    Commands Handling   >>>>>>>>>>>>>>>>>>>>>>
        /// <summary>
        /// Command names are matched exactly, with case counting. Unknown names are ignored, and
        /// exceptions from either handler are caught here and shown to the user in a message box.
        /// </summary>
        public override void HandleCommandEvent(Controllers.IView sender, CommandEventArgs args)
        {
            try
            {
                if (args.CommandName == "UpdateData")
                {
                    applyData();
                }
                if (args.CommandName == "RestoreData")
                {
                    restoreData();
                }
            }
            catch (Exception exp)
            {
                MessageBox.Show(exp.Message);
            }

        }
        #endregion

        public override void Load()
        {
            // The item is taken only if it is a Chiller. Any other type, or no item, leaves
            // m_chiller as it was, which on a first Load is null and triggers the exception below.
            object obj = Context.GetDataItem("SelectedChiller");
            if (obj is Chiller)
            { m_chiller = obj as Chiller; }
            if (m_chiller == null)
            {
                throw new Exception("Invalid Input Data");
            }
            // Order matters here because populateData copies the chiller's list, so the presets
            // must be written first. Each Load replaces whatever coefficients the chiller held
            // with the presets.
            InitializeChillerCoefficientsData();
            populateData();

        }
        public void InitializeChillerCoefficientsData()
        {
            // Clearing before adding keeps the list at exactly six items, so GetItem(0) to
            // GetItem(5) below are in range.
            m_chiller.ChillerCoefficientsData.ClearAllData();
            for (int index = 0; index < 6; index++)
            {
                ChillerCoefficientsDataItem cItem = new ChillerCoefficientsDataItem();
                m_chiller.ChillerCoefficientsData.AddDataItem(cItem);
            }
            // The chiller type is the same within each if/else-if pair and differs between pairs,
            // so at most one block writes values. Combinations without a block, such as
            // Centrifugal with AirCooled, keep the six items as a new ChillerCoefficientsDataItem
            // leaves them.
            if (m_chiller.ChillersType == ChillerType.Reciprocating && m_chiller.CondensorsType == CondensorType.AirCooled)
            {
                m_chiller.ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = 0.5761729;
                m_chiller.ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value =0.0206313;
                m_chiller.ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value =0.0000776;
                m_chiller.ChillerCoefficientsData.GetItem(3).CoefficientsVal.Value =-0.0035118;
                m_chiller.ChillerCoefficientsData.GetItem(4).CoefficientsVal.Value =0.0000031; 
                m_chiller.ChillerCoefficientsData.GetItem(5).CoefficientsVal.Value =-0.0000786;
            }
            else if (m_chiller.ChillersType == ChillerType.Reciprocating && m_chiller.CondensorsType == CondensorType.WaterCooled)
            {
                m_chiller.ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = 0.58531422;
                m_chiller.ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value = 0.01539593;
                m_chiller.ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value = 0.00007296;
                m_chiller.ChillerCoefficientsData.GetItem(3).CoefficientsVal.Value = -0.00007296;
                m_chiller.ChillerCoefficientsData.GetItem(4).CoefficientsVal.Value = -0.00000715;
                m_chiller.ChillerCoefficientsData.GetItem(5).CoefficientsVal.Value = 0.00004597;
            }

            if (m_chiller.ChillersType == ChillerType.Screw && m_chiller.CondensorsType == CondensorType.AirCooled)
            {
               m_chiller.ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = -0.09464899;
               m_chiller.ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value = 0.0383407;
               m_chiller.ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value = -0.00009205;
               m_chiller.ChillerCoefficientsData.GetItem(3).CoefficientsVal.Value = 0.00378007;
               m_chiller.ChillerCoefficientsData.GetItem(4).CoefficientsVal.Value = -0.00001375;
               m_chiller.ChillerCoefficientsData.GetItem(5).CoefficientsVal.Value = -0.00015464;
            }
            else if (m_chiller.ChillersType == ChillerType.Screw && m_chiller.CondensorsType == CondensorType.WaterCooled)
            {
                m_chiller.ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = 0.33269598;
                m_chiller.ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value = 0.00729116;
                m_chiller.ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value = -0.00049938;
                m_chiller.ChillerCoefficientsData.GetItem(3).CoefficientsVal.Value = 0.01598983;
                m_chiller.ChillerCoefficientsData.GetItem(4).CoefficientsVal.Value = -0.00028254;
                m_chiller.ChillerCoefficientsData.GetItem(5).CoefficientsVal.Value = 0.00052346;
            }

            if (m_chiller.ChillersType == ChillerType.Scroll && m_chiller.CondensorsType == CondensorType.AirCooled)
            {
                m_chiller.ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = 0.4007068;
                m_chiller.ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value = 0.0186154;
                m_chiller.ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value = 0.0000719;
                m_chiller.ChillerCoefficientsData.GetItem(3).CoefficientsVal.Value = 0.0017729;
                m_chiller.ChillerCoefficientsData.GetItem(4).CoefficientsVal.Value = -0.0000201;
                m_chiller.ChillerCoefficientsData.GetItem(5).CoefficientsVal.Value = -0.0000827;
            }
            else if (m_chiller.ChillersType == ChillerType.Scroll && m_chiller.CondensorsType == CondensorType.WaterCooled)
            {
                m_chiller.ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = 0.36131454;
                m_chiller.ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value = 0.01855477;
                m_chiller.ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value = 0.00003011;
                m_chiller.ChillerCoefficientsData.GetItem(3).CoefficientsVal.Value = 0.00093592;
                m_chiller.ChillerCoefficientsData.GetItem(4).CoefficientsVal.Value = -0.00001518;
                m_chiller.ChillerCoefficientsData.GetItem(5).CoefficientsVal.Value = -0.00005481;
            }

            if (m_chiller.ChillersType == ChillerType.Centrifugal && m_chiller.CondensorsType == CondensorType.WaterCooled)
            {
                m_chiller.ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = -0.29861976;
                m_chiller.ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value = 0.02996076;
                m_chiller.ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value = -0.00080125;
                m_chiller.ChillerCoefficientsData.GetItem(3).CoefficientsVal.Value = 0.01736268;
                m_chiller.ChillerCoefficientsData.GetItem(4).CoefficientsVal.Value = -0.00032606;
                m_chiller.ChillerCoefficientsData.GetItem(5).CoefficientsVal.Value = 0.00063139;
            }
        }
        #region Methods
        void populateData()
        {
            try
            {
                m_chillerCoefficientsData = new DataTable();
                m_chillerCoefficientsData.Columns.Add("Sr. No.");
                m_chillerCoefficientsData.Columns.Add("Coefficients");


                loadChillerCoefficientsData(m_chillerCoefficientsData);
                // On the Load path the list was just reset to six items, so this holds and the
                // event fires; an empty list would fire nothing.
                if (m_chillerCoefficientsData.Rows.Count > 0)
                {
                    // The title stays empty for any combination not listed below, the same
                    // combinations InitializeChillerCoefficientsData has no presets for.
                    string title = "";
                    if (m_chiller.ChillersType == ChillerType.Reciprocating && m_chiller.CondensorsType == CondensorType.AirCooled)
                    {
                        title = "Reciprocating Chiller and AirCooled Condensor";
                    }
                    else if (m_chiller.ChillersType == ChillerType.Reciprocating && m_chiller.CondensorsType == CondensorType.WaterCooled)
                    {
                        title = "Reciprocating Chiller and WaterCooled Condensor";
                    }
                    else if (m_chiller.ChillersType == ChillerType.Screw && m_chiller.CondensorsType == CondensorType.AirCooled)
                    {
                        title = "Screw Chiller and AirCooled Condensor";
                    }
                    else if (m_chiller.ChillersType == ChillerType.Screw && m_chiller.CondensorsType == CondensorType.WaterCooled)
                    {
                        title = "Screw Chiller and WaterCooled Condensor";
                    }
                    else if (m_chiller.ChillersType == ChillerType.Scroll && m_chiller.CondensorsType == CondensorType.AirCooled)
                    {
                        title = "Scroll Chiller and AirCooled Condensor";
                    }
                    else if (m_chiller.ChillersType == ChillerType.Scroll && m_chiller.CondensorsType == CondensorType.WaterCooled)
                    {
                        title = "Scroll Chiller and WaterCooled Condensor";
                    }
                    else if (m_chiller.ChillersType == ChillerType.Centrifugal && m_chiller.CondensorsType == CondensorType.WaterCooled)
                    {
                        title = "Centrifugal Chiller and WaterCooled Condensor";
                    }
                    // The table is passed by reference, not copied, so applyData reads the same
                    // object the view was handed.
                    Dictionary<string, object> inputData = new Dictionary<string, object>()
                    {
                        {"DataTable",m_chillerCoefficientsData},
                        {"LabelString",title}
                    };
                    CommandEventArgs argsNext = CreateCommandEventArgs("UpdateAndShowDialog", inputData);
                    FireModelPropertyChanged(this, argsNext);

                }
            }
            catch (Exception ex)
            {
                // The original message is kept after the prefix. Load does not catch this, so it
                // reaches Load's caller.
                throw new Exception("Error initiating Chiller coefficients\n" + ex.Message);
            }
        }
        private void loadChillerCoefficientsData(DataTable dataTable)
        {
            // Clearing first makes the row just added sit at index i, which the two assignments
            // below rely on. The DataGridViewRow only serves to create a row, since both of its
            // cells are then overwritten.
            dataTable.Rows.Clear();
            ChillerCoefficientsData cData = m_chiller.ChillerCoefficientsData;
            for (int i = 0; i < cData.GetNumDataItems(); i++)
            {
                DataGridViewRow dtRow = new DataGridViewRow();
                dataTable.Rows.Add(dtRow);
                ChillerCoefficientsDataItem rData = cData.GetItem(i);
                // Sr. No. is one-based: item i fills row i, labeled i + 1. For example, item 0 of
                // a reciprocating air-cooled chiller, 0.5761729, shows in the row labeled 1.
                dataTable.Rows[i][0] = i + 1;              
                dataTable.Rows[i][1] = rData.CoefficientsVal.Value;
            }
        }
        void applyData()
        {
            try
            {
                List<PairComm> data = new List<PairComm>();
                for (int rowIndex = 0; rowIndex < m_chillerCoefficientsData.Rows.Count; rowIndex++)
                {
                    // Only column 1 is read. The Sr. No. column and the second PairComm value, 0,
                    // play no further part, since only X is copied out below.
                    PairComm pData = new PairComm(Convert.ToDouble(m_chillerCoefficientsData.Rows[rowIndex][1]), 0);
                    data.Add(pData);
                }
                // The list is rebuilt in row order, so row k becomes item k, and the item count
                // follows the row count.
                m_chiller.ChillerCoefficientsData.ClearAllData();
                foreach (PairComm pair in data)
                {
                    ChillerCoefficientsDataItem item = new ChillerCoefficientsDataItem();
                    item.CoefficientsVal.Value = pair.X.Value;
                    m_chiller.ChillerCoefficientsData.AddDataItem(item);

                }
            }
            catch (Exception exp)
            {
                // HandleCommandEvent catches this and shows the combined message to the user.
                throw new Exception("Invalid Input data.\n" + exp.Message);
            }
        }
        void restoreData()
        {
        }
        #endregion
    }
}
