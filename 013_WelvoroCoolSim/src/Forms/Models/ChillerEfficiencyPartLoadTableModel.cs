/*
 * Loads the chiller stored under "SelectedChiller" in the shared context and overwrites its
 * coefficient list with three preset values picked by chiller and condenser type. It copies those
 * values into a two-column DataTable and fires "UpdateAndShowDialog" with the table and a caption.
 * The view edits that same table object, and an "UpdateData" command parses every row back into
 * fresh items on the chiller. Load has to run before any command, because both the chiller and the
 * table are set up there.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.AtomLists;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Views;
using System.Data;
using Welvoro.CoolSim.Forms.Controllers;

namespace Welvoro.CoolSim.Forms.Models
{
    public class ChillerEfficiencyPartLoadTableModel : ModelBase
    {
        /// <summary>
        /// Load is the only place this is set, and every other method reads it, so calling
        /// InitializeChillerCoefficientsData before a successful Load fails on null.
        /// </summary>
        private Welvoro.CoolSim.Comms.Chiller m_chiller = null;
        /// <summary>
        /// Stays null until Load reaches populateData. An earlier "UpdateData" therefore fails
        /// inside applyData and shows up as an "Invalid Input data." message box.
        /// </summary>
        private DataTable m_chillerCoefficientsData;



        public ChillerEfficiencyPartLoadTableModel(ICommContext context)
            : base(context)
        { }

        #region Event Handlers

        /// <summary>
        /// Exceptions from either command are shown in a message box here, and a failed apply leaves
        /// the dialog open and the chiller data as it was before the call.
        /// </summary>
        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            try
            {
                // Names must match exactly, and each one is tested on its own; any other command
                // name does nothing.
                if (args.CommandName == "UpdateData")
                    applyData();
                if (args.CommandName == "RestoreData")
                    restoreData();
            }
            catch (Exception ex) { MessageBox.Show(ex.Message); }
        }

        #endregion Event Handlers

        #region Public Methods

        public override void Load()
        {
            // A value here that is not a Chiller leaves the field as it was, so the null check
            // below throws only when no earlier Load has set a chiller.
            object inputData = Context.GetDataItem("SelectedChiller");
            if (inputData is Chiller)
                m_chiller = inputData as Chiller;

            if (m_chiller == null)
                throw new Exception("Invalid Input Data");

            //For each chiller type it should have autopopulated values
            InitializeChillerCoefficientsData();

            // Runs after the presets are written, so the table shows the presets and not whatever
            // coefficients the chiller held before. Exceptions from either step pass straight to
            // Load's caller.
            populateData();
        }

        /// <summary>
        /// This function initializes the coefficients of the polynomial.
        /// the coefficients are initialized based on the chiller type and condensor type selected.
        /// </summary>
        public void InitializeChillerCoefficientsData()
        {
            // Earlier coefficients are discarded here even when no type branch below matches.
            m_chiller.ChillerCoefficientsData.ClearAllData();
            //Creates 3 datapoints objects
            for (int i = 0; i < 3; i++)
            {
                // When the chiller and condenser pair matches no branch below, for example
                // Centrifugal with AirCooled, the new items keep whatever value their constructor
                // gives.
                ChillerCoefficientsDataItem item = new ChillerCoefficientsDataItem();
                m_chiller.ChillerCoefficientsData.AddDataItem(item);
            }
            //for Reciprocating Chiller with AirCooled Condensor
            if (m_chiller.ChillersType == ChillerType.Reciprocating &&
                m_chiller.CondensorsType == CondensorType.AirCooled)
            {
                // Indices 0 to 2 refer to the items just added. The separate if chains test
                // different chiller types, so at most one branch in this method runs.
                m_chiller.ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = 0.1144374;
                m_chiller.ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value = 0.5459334;
                m_chiller.ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value = 0.5459334;

            }

            //for Reciprocating Chiller with WaterCooled Condensor
            else if (m_chiller.ChillersType == ChillerType.Reciprocating &&
                m_chiller.CondensorsType == CondensorType.WaterCooled)
            {
                m_chiller.ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = 0.3301883;
                m_chiller.ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value = 0.2355429;
                m_chiller.ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value = 0.4607082;
            }

            //for Screw Chiller with AirCooled Condensor
            if (m_chiller.ChillersType == ChillerType.Screw &&
                m_chiller.CondensorsType == CondensorType.AirCooled)
            {
                m_chiller.ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = 0.0364872;
                m_chiller.ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value = 0.7347429;
                m_chiller.ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value = 0.2199474;
            }

            //for Screw Chiller with WaterCooled Condensor
            else if (m_chiller.ChillersType == ChillerType.Screw &&
                m_chiller.CondensorsType == CondensorType.WaterCooled)
            {
                m_chiller.ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = 0.1714927;
                m_chiller.ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value = 0.588202;
                m_chiller.ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value = 0.2373725;
            }
            //for Scroll Chiller with AirCooled Condensor
            if (m_chiller.ChillersType == ChillerType.Scroll &&
                m_chiller.CondensorsType == CondensorType.AirCooled)
            {
                m_chiller.ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = 0.0636911;
                m_chiller.ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value = 0.584883;
                m_chiller.ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value = 0.3528027;
            }

            //for Scroll Chiller with WaterCooled Condensor
            else if (m_chiller.ChillersType == ChillerType.Scroll &&
                m_chiller.CondensorsType == CondensorType.WaterCooled)
            {
                m_chiller.ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = 0.0814413;
                m_chiller.ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value = 0.4192714;
                m_chiller.ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value = 0.499396;
            }
            if (m_chiller.ChillersType == ChillerType.Centrifugal &&
                m_chiller.CondensorsType == CondensorType.WaterCooled)
            {
                m_chiller.ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = 0.0441195;
                m_chiller.ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value = 0.640367;
                m_chiller.ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value = 0.3195553;
            }
        }

        #endregion Public Methods

        #region Private Methods

        private void populateData()
        {
            try
            {
                // A new table is made on every call, so a table handed out by an earlier Load is
                // no longer the one applyData reads.
                m_chillerCoefficientsData = new DataTable();
                // Columns added by name alone have type string, so the numbers are stored as text
                // and applyData must parse them back.
                m_chillerCoefficientsData.Columns.Add("Sr. No.");
                m_chillerCoefficientsData.Columns.Add("Coefficients");
                loadChillerCoefficientsData(m_chillerCoefficientsData);                 

                // If the chiller has no items, no event is fired and the dialog is not asked to
                // open.
                if (m_chillerCoefficientsData.Rows.Count > 0)
                {
                    // Stays empty for any type pair without a branch below, which is the same set
                    // of cases in which no presets were written.
                    String labelString = "";
                    //for Reciprocating Chiller with AirCooled Condensor
                    if (m_chiller.ChillersType == ChillerType.Reciprocating &&
                        m_chiller.CondensorsType == CondensorType.AirCooled)
                    {
                        labelString = "Reciprocating Chiller and AirCooled Condensor";
                    }

                    //for Reciprocating Chiller with WaterCooled Condensor
                    else if (m_chiller.ChillersType == ChillerType.Reciprocating &&
                        m_chiller.CondensorsType == CondensorType.WaterCooled)
                    {
                        labelString = "Reciprocating Chiller and WaterCooled Condensor";
                    }

                    //for Screw Chiller with AirCooled Condensor
                    if (m_chiller.ChillersType == ChillerType.Screw &&
                        m_chiller.CondensorsType == CondensorType.AirCooled)
                    {
                        labelString = "Screw Chiller and AirCooled Condensor";
                    }

                    //for Screw Chiller with WaterCooled Condensor
                    else if (m_chiller.ChillersType == ChillerType.Screw &&
                        m_chiller.CondensorsType == CondensorType.WaterCooled)
                    {
                        labelString = "Screw Chiller and WaterCooled Condensor";
                    }
                    //for Scroll Chiller with AirCooled Condensor
                    if (m_chiller.ChillersType == ChillerType.Scroll &&
                        m_chiller.CondensorsType == CondensorType.AirCooled)
                    {
                        labelString = "Scroll Chiller and AirCooled Condensor";
                    }

                    //for Scroll Chiller with WaterCooled Condensor
                    else if (m_chiller.ChillersType == ChillerType.Scroll &&
                        m_chiller.CondensorsType == CondensorType.WaterCooled)
                    {
                        labelString = "Scroll Chiller and WaterCooled Condensor";
                    }

                    if (m_chiller.ChillersType == ChillerType.Centrifugal &&
                        m_chiller.CondensorsType == CondensorType.WaterCooled)
                    {
                        labelString = "Centrifugal Chiller and WaterCooled Condensor";
                    }

                    // The table is passed by reference, so edits made on it by the event's handler
                    // are exactly what applyData reads later.
                    Dictionary<string, object> parameters = new Dictionary<string, object>()
                    {
                        { "DataTable", m_chillerCoefficientsData },
                        { "LabelString", labelString }
                    };

                    CommandEventArgs cmdArgs = CreateCommandEventArgs("UpdateAndShowDialog", parameters);
                    // This call is inside the try, so an exception thrown by a listener also gets
                    // the "Error initiating" prefix.
                    FireModelPropertyChanged(this, cmdArgs);
                }
            }
            catch (Exception ex)
            {
                throw new Exception("Error initiating Chiller coefficients\n" + ex.Message);
            }
        }

        private void loadChillerCoefficientsData(DataTable dataTable)
        {
            // Clearing makes row i line up with item i, which the index assignments below depend
            // on.
            dataTable.Rows.Clear();
            ChillerCoefficientsData chillerCoefficientsData = m_chiller.ChillerCoefficientsData;
            for (int i = 0; i < chillerCoefficientsData.GetNumDataItems(); i++)
            {
                DataGridViewRow row = new DataGridViewRow();
                dataTable.Rows.Add(row);
                ChillerCoefficientsDataItem coefficientsDataItem = chillerCoefficientsData.GetItem(i);
                
                // Numbering starts at 1 while item indices start at 0. Three items give the rows
                // "1", "2" and "3", each with its coefficient as text.
                dataTable.Rows[i][0] = i + 1;
                dataTable.Rows[i][1] = coefficientsDataItem.CoefficientsVal.Value;
            }
        }

        // we apply and save the data to the chiller object.
        private void applyData()
        {
            try
            {
                // Every row is converted before the chiller is cleared, so a cell that will not
                // parse throws while the chiller still holds its old items.
                List<PairComm> coefficientsData = new List<PairComm>();
                for (int i = 0; i < m_chillerCoefficientsData.Rows.Count; i++)
                {
                    // Parses the text cell with the current culture; for example "0.25" gives X =
                    // 0.25. The Y of 0.0 is never read.
                    PairComm chillerCoefficientsData = new PairComm(
                        Convert.ToDouble(m_chillerCoefficientsData.Rows[i][1]), 0.0);
                    coefficientsData.Add(chillerCoefficientsData);
                }

                //clear all data first.
                m_chiller.ChillerCoefficientsData.ClearAllData();

                // The chiller ends up with one item per table row, so the count follows the table
                // rather than the three items Load created.
                foreach (PairComm pairComm in coefficientsData)
                {
                    ChillerCoefficientsDataItem item = new ChillerCoefficientsDataItem();
                    item.CoefficientsVal.Value = pairComm.X.Value;
                    m_chiller.ChillerCoefficientsData.AddDataItem(item);
                }
            }
            catch (Exception ex)
            {
                // This wrapped message is what HandleCommandEvent shows to the user.
                throw new Exception("Invalid Input data.\n" + ex.Message);
            }
        }

        private void restoreData()
        {
            /*Restoration is done in the form itself as it happens on events of mouse and key*/

        }

        #endregion Private Methods
    }
}
