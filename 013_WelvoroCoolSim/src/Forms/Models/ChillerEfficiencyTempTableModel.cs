/*
 * Does the same job as the part-load model, but with six temperature-table coefficients per
 * chiller and condenser pair instead of three. Load takes the chiller from the context entry
 * "SelectedChiller", replaces its coefficient items with the preset set for its type pair, and
 * mirrors them into a DataTable. It then raises "UpdateAndShowDialog" so a view can show that
 * table with a caption. The view's edits to that table object are written back as new coefficient
 * items when "UpdateData" arrives. "RestoreData" is accepted but changes nothing here.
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
    public class ChillerEfficiencyTempTableModel : ModelBase
    {
        /// <summary>
        /// Assigned only in Load. InitializeChillerCoefficientsData, populateData and applyData all
        /// use it, so they depend on Load having found a Chiller.
        /// </summary>
        private Welvoro.CoolSim.Comms.Chiller m_chiller = null;
        /// <summary>
        /// The only link between what the view edits and what applyData writes. It is replaced on
        /// each Load and is null before the first one.
        /// </summary>
        private DataTable m_chillerCoefficientsData;



        public ChillerEfficiencyTempTableModel(ICommContext context)
            : base(context)
        { }

        #region Event Handlers

        /// <summary>
        /// Exceptions from either command are shown to the user here, and a failed apply leaves
        /// the chiller with its previous coefficients.
        /// </summary>
        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            try
            {
                // An unmatched name leaves everything as it was. Because the two tests are
                // independent, a name can trigger at most one of the handlers.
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
            // A context value of another type is ignored rather than rejected, so a chiller kept
            // from an earlier Load would still be used.
            object inputData = Context.GetDataItem("SelectedChiller");
            if (inputData is Chiller)
                m_chiller = inputData as Chiller;

            // Stops Load before any coefficients are touched, and the exception reaches Load's
            // caller, since Load does not catch.
            if (m_chiller == null)
                throw new Exception("Invalid Input Data");

            //For each chiller type it should have autopopulated values
            InitializeChillerCoefficientsData();

            // Called after the presets are written, so the table reflects the presets and not any
            // values the chiller carried into this Load.
            populateData();
        }

        /// <summary>
        /// This function initializes the coefficients of the polynomial.
        /// the coefficients are initialized based on the chiller type and condensor type selected.
        /// </summary>
        public void InitializeChillerCoefficientsData()
        {
            // Whatever coefficient list the chiller held, including one saved by an earlier
            // "UpdateData", is emptied on every Load.
            m_chiller.ChillerCoefficientsData.ClearAllData();
            //Creates 6 datapoints object in case of temp
            for (int i = 0; i < 6; i++)
            {
                // Six blank items are added, one for each index 0 to 5 set below. For a type pair
                // with no branch, such as Centrifugal with AirCooled, they keep the value a new
                // item starts with.
                ChillerCoefficientsDataItem item = new ChillerCoefficientsDataItem();
                m_chiller.ChillerCoefficientsData.AddDataItem(item);
            }
            //for Reciprocating Chiller with AirCooled Condensor
            if (m_chiller.ChillersType == ChillerType.Reciprocating &&
                m_chiller.CondensorsType == CondensorType.AirCooled)
            {
                // Each branch writes all six indices on the items just created. The chains test
                // different chiller types, so at most one branch applies.
                m_chiller.ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = 0.665344;
                m_chiller.ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value = -0.0138382;
                m_chiller.ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value = 0.0001473;
                m_chiller.ChillerCoefficientsData.GetItem(3).CoefficientsVal.Value = 0.007128;
                m_chiller.ChillerCoefficientsData.GetItem(4).CoefficientsVal.Value = 0.0000457;
                m_chiller.ChillerCoefficientsData.GetItem(5).CoefficientsVal.Value = -0.0001032;

            }

            //for Reciprocating Chiller with WaterCooled Condensor
            else if (m_chiller.ChillersType == ChillerType.Reciprocating &&
                m_chiller.CondensorsType == CondensorType.WaterCooled)
            {
                m_chiller.ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = 0.461400405302823;
                m_chiller.ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value = -0.00882156170779519;
                m_chiller.ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value = 0.0000822250518800136;
                m_chiller.ChillerCoefficientsData.GetItem(3).CoefficientsVal.Value = 0.00926606685080204;
                m_chiller.ChillerCoefficientsData.GetItem(4).CoefficientsVal.Value = 0.0000572210319288887;
                m_chiller.ChillerCoefficientsData.GetItem(5).CoefficientsVal.Value = -0.000115940281302907;
            }

            //for Screw Chiller with AirCooled Condensor
            if (m_chiller.ChillersType == ChillerType.Screw &&
                m_chiller.CondensorsType == CondensorType.AirCooled)
            {
                m_chiller.ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = 0.1354563;
                m_chiller.ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value = 0.0229294;
                m_chiller.ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value = -0.000161;
                m_chiller.ChillerCoefficientsData.GetItem(3).CoefficientsVal.Value = -0.0023539;
                m_chiller.ChillerCoefficientsData.GetItem(4).CoefficientsVal.Value = 0.0001299;
                m_chiller.ChillerCoefficientsData.GetItem(5).CoefficientsVal.Value = -0.0001868;
            }

            //for Screw Chiller with WaterCooled Condensor
            else if (m_chiller.ChillersType == ChillerType.Screw &&
                m_chiller.CondensorsType == CondensorType.WaterCooled)
            {
                m_chiller.ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = 0.666254;
                m_chiller.ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value = 0.0006858;
                m_chiller.ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value = 0.0002849;
                m_chiller.ChillerCoefficientsData.GetItem(3).CoefficientsVal.Value = -0.0034167;
                m_chiller.ChillerCoefficientsData.GetItem(4).CoefficientsVal.Value = 0.0002548;
                m_chiller.ChillerCoefficientsData.GetItem(5).CoefficientsVal.Value = -0.0004819;
            }
            //for Scroll Chiller with AirCooled Condensor
            if (m_chiller.ChillersType == ChillerType.Scroll &&
                m_chiller.CondensorsType == CondensorType.AirCooled)
            {
                m_chiller.ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = 0.9900655;
                m_chiller.ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value = -0.0058414;
                m_chiller.ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value = 0.0001645;
                m_chiller.ChillerCoefficientsData.GetItem(3).CoefficientsVal.Value = -0.0066113;
                m_chiller.ChillerCoefficientsData.GetItem(4).CoefficientsVal.Value = 0.000168;
                m_chiller.ChillerCoefficientsData.GetItem(5).CoefficientsVal.Value = -0.000225;
            }

            //for Scroll Chiller with WaterCooled Condensor
            else if (m_chiller.ChillersType == ChillerType.Scroll &&
                m_chiller.CondensorsType == CondensorType.WaterCooled)
            {
                m_chiller.ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = 1.0012143;
                m_chiller.ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value = -0.0102698;
                m_chiller.ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value = 0.000167;
                m_chiller.ChillerCoefficientsData.GetItem(3).CoefficientsVal.Value = -0.0012813;
                m_chiller.ChillerCoefficientsData.GetItem(4).CoefficientsVal.Value = 0.0001461;
                m_chiller.ChillerCoefficientsData.GetItem(5).CoefficientsVal.Value = -0.0002195;
            }
            // Only a WaterCooled condenser is covered for Centrifugal; any other condenser leaves
            // all six items unset.
            if (m_chiller.ChillersType == ChillerType.Centrifugal &&
                m_chiller.CondensorsType == CondensorType.WaterCooled)
            {
                m_chiller.ChillerCoefficientsData.GetItem(0).CoefficientsVal.Value = 0.5177719;
                m_chiller.ChillerCoefficientsData.GetItem(1).CoefficientsVal.Value = -0.0040036;
                m_chiller.ChillerCoefficientsData.GetItem(2).CoefficientsVal.Value = 0.0000202;
                m_chiller.ChillerCoefficientsData.GetItem(3).CoefficientsVal.Value = 0.0069879;
                m_chiller.ChillerCoefficientsData.GetItem(4).CoefficientsVal.Value = 0.0000829;
                m_chiller.ChillerCoefficientsData.GetItem(5).CoefficientsVal.Value = -0.0001546;
            }
        }

        #endregion Public Methods

        #region Private Methods

        private void populateData()
        {
            try
            {
                // A new table replaces the previous one each time, so only the table sent by the
                // latest Load feeds applyData.
                m_chillerCoefficientsData = new DataTable();
                m_chillerCoefficientsData.Columns.Add("Sr. No.");
                // Both columns are string-typed because they are added by name only, so each
                // coefficient is kept as its text form.
                m_chillerCoefficientsData.Columns.Add("Coefficients");
                loadChillerCoefficientsData(m_chillerCoefficientsData);

                // The event is raised only when at least one item was copied, so a chiller with no
                // items never opens the dialog.
                if (m_chillerCoefficientsData.Rows.Count > 0)
                {
                    // Stays empty for exactly the pairs that received no presets.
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

                    // The caption and the live table go out together. Because the table is a
                    // reference, the handler's edits land in m_chillerCoefficientsData.
                    Dictionary<string, object> parameters = new Dictionary<string, object>()
                    {
                        { "DataTable", m_chillerCoefficientsData },
                        { "LabelString", labelString }
                    };

                    CommandEventArgs cmdArgs = CreateCommandEventArgs("UpdateAndShowDialog", parameters);
                    // Listener exceptions are caught by the surrounding try and rethrown with the
                    // "Error initiating" prefix.
                    FireModelPropertyChanged(this, cmdArgs);
                }
            }
            catch (Exception ex)
            {
                // Only the inner exception's message survives; its type and stack are not carried
                // into the new exception.
                throw new Exception("Error initiating Chiller coefficients\n" + ex.Message);
            }
        }

        private void loadChillerCoefficientsData(DataTable dataTable)
        {
            // An emptied table lets the index-based writes below address row i as item i.
            dataTable.Rows.Clear();
            ChillerCoefficientsData chillerCoefficientsData = m_chiller.ChillerCoefficientsData;
            for (int i = 0; i < chillerCoefficientsData.GetNumDataItems(); i++)
            {
                DataGridViewRow row = new DataGridViewRow();
                dataTable.Rows.Add(row);
                ChillerCoefficientsDataItem coefficientsDataItem = chillerCoefficientsData.GetItem(i);
                
                // With the six items loaded, the rows are numbered "1" to "6", so the number shown
                // is one more than the item index.
                dataTable.Rows[i][0] = i + 1;
                dataTable.Rows[i][1] = coefficientsDataItem.CoefficientsVal.Value;
            }
        }

        // we apply and save the data to the chiller object.
        private void applyData()
        {
            try
            {
                // Parsing all rows into this list before clearing keeps the chiller's current six
                // items intact if any cell fails to convert.
                List<PairComm> coefficientsData = new List<PairComm>();
                for (int i = 0; i < m_chillerCoefficientsData.Rows.Count; i++)
                {
                    PairComm chillerCoefficientsData = new PairComm(
                        Convert.ToDouble(m_chillerCoefficientsData.Rows[i][1]), 0.0);
                    coefficientsData.Add(chillerCoefficientsData);
                }

                //clear all data first.
                m_chiller.ChillerCoefficientsData.ClearAllData();

                // One item is created per table row, in row order, so index i on the chiller
                // matches row i of the edited table.
                foreach (PairComm pairComm in coefficientsData)
                {
                    ChillerCoefficientsDataItem item = new ChillerCoefficientsDataItem();
                    item.CoefficientsVal.Value = pairComm.X.Value;
                    m_chiller.ChillerCoefficientsData.AddDataItem(item);
                }
            }
            catch (Exception ex)
            {
                // Both parse errors and a null table end up here, and HandleCommandEvent then
                // shows the message to the user.
                throw new Exception("Invalid Input data.\n" + ex.Message);
            }
        }

        /// <summary>
        /// Receives "RestoreData" and leaves both the chiller and the table unchanged.
        /// </summary>
        private void restoreData()
        {
            /*Restoration is done in the form itself as it happens on events of mouse and key*/

        }

        #endregion Private Methods
    }
}
