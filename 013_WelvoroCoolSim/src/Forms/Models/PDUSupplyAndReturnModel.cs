/*
 * Backs a dialog that edits the positions and sizes of one PDU's supply or return openings as rows
 * of a DataTable. Load reads the PDU and the dialog kind from the context. populateData then
 * builds a working table in the preferred length unit, plus a meter copy kept for restoring, and
 * hands the working table to the view in an UpdateAndShowDialog event. Later commands arrive
 * through HandleCommandEvent: they resize the table to the PDU's IO count, convert its cells
 * between units, let the PDU lay the openings out itself, or write the rows back to the PDU in
 * meters. m_lengthUnit is the unit the working table holds, and m_lastLengthUnit is the unit
 * addNewRow converts incoming values from. Every command relies on the PDU and tables that Load
 * sets up.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Controllers;
using System.Data;

namespace Welvoro.CoolSim.Forms.Models
{
    public class PDUSupplyAndReturnModel : ModelBase
    {
        /// <summary>
        /// Set only by Load from the SelectedPDU context item; every later step reads and writes
        /// openings through it.
        /// </summary>
        private PDU m_pdu;

        /// <summary>
        /// Stays UNKNOWN until Load reads a string AirFlow item; while UNKNOWN, applyData,
        /// restoreData and autoDistribute match neither branch and do nothing.
        /// </summary>
        private enum AirFlow { SUPPLY , RETURN , UNKNOWN}
        /// <summary>
        /// Each member pairs with one string in getLengthUnitEnum and getLengthUnitString, so
        /// adding a unit needs a case in both.
        /// </summary>
        private enum LengthUnit {M , CM , MM , FT , IN , U}
        private AirFlow m_airFlow = AirFlow.UNKNOWN;
        /// <summary>
        /// Width and depth given to placeholder rows, in whatever unit addNewRow converts from at
        /// the time; such rows get zero offsets.
        /// </summary>
        private readonly double m_defaultVal = 0.25;
        /// <summary>
        /// Unit the cells of m_supplyReturnData are currently in; applySupplyData and
        /// applyReturnData convert from it to meters.
        /// </summary>
        private LengthUnit m_lengthUnit;
        /// <summary>
        /// Unit that values passed to addNewRow are taken to be in; it defaults to M, the first
        /// enum member, and updateUnit sets it to the unit being left.
        /// </summary>
        private LengthUnit m_lastLengthUnit;
        /// <summary>
        /// Working table shown and edited by the view: column 0 is the row number, and columns 1 to
        /// 4 hold offset X, the second offset, dimension X and the second dimension.
        /// </summary>
        private DataTable m_supplyReturnData;
        /// <summary>
        /// Copy of the PDU's openings taken by populateData while m_lengthUnit is M, so restoreData
        /// can write it back without conversion.
        /// </summary>
        private DataTable m_originalData;

        public PDUSupplyAndReturnModel(ICommContext context) : base(context)
        {
            // stop using waiting cursor
            new UseWaitingCursor().StopWaiting(context);
        }

        public override void Load()
        {
            try
            {
                // The item is used only when it is a PDU; anything else leaves m_pdu null and
                // trips the check below.
                object pduObj = this.Context.GetDataItem("SelectedPDU");
                if (pduObj is PDU)
                {
                    m_pdu = pduObj as PDU;
                }
                object formType = this.Context.GetDataItem("AirFlow");
                if (formType is string)
                {
                    string dialogText = formType as string;
                    // Only the exact text Supply selects SUPPLY; any other string, including a
                    // lower-case supply, selects RETURN.
                    m_airFlow = dialogText == "Supply" ? AirFlow.SUPPLY : AirFlow.RETURN;
                }
                // A missing or non-string AirFlow item leaves UNKNOWN, so both inputs must be
                // present before populateData runs.
                if(m_pdu == null || m_airFlow == AirFlow.UNKNOWN)
                {
                    throw new Exception("Invalid Input Data");
                }
                populateData();
            }
            catch (Exception e)
            {
                // Every failure here, including populateData's more detailed message, reaches the
                // caller as this one generic message.
                throw new Exception("Invalid Input Data");
            }
        }

        /// <summary>
        /// Subclasses StandardFormViewSpec only to reach its fireEndLongOperationEvent from the
        /// model's constructor.
        /// </summary>
        private class UseWaitingCursor : StandardFormViewSpec
        {
            public void StopWaiting(ICommContext context)
            {
                this.fireEndLongOperationEvent(context);
            }
        }

        private void updateRowCount(Dictionary<string, object> data)
        {
            // The target row count comes from the PDU's IO count, not from the command data. With
            // 5 IO and 3 rows, two default rows numbered 4 and 5 are appended; with 2 IO and 3
            // rows, row 3 is dropped; with equal counts nothing changes.
            int pduCountIO = m_pdu.NumberOfIO.Value;
            if (pduCountIO < m_supplyReturnData.Rows.Count)
            {
                setMaxRowCount(pduCountIO);
                return;
            }
            var rowDiff = pduCountIO - m_supplyReturnData.Rows.Count;
            for (int i = 0; i < rowDiff; i++)
            {
                // Appended rows get zero offsets and the default size, converted by addNewRow from
                // m_lastLengthUnit into m_lengthUnit like any other row.
                List<double> rowData = new List<double>();
                rowData.Add(0.0);
                rowData.Add(0.0);
                rowData.Add(m_defaultVal);
                rowData.Add(m_defaultVal);
                addNewRow(rowData, m_supplyReturnData, true);
            }
        }

        private void setMaxRowCount(int count)
        {
            // Rows are removed from the end, so the surviving rows keep their numbers 1 to count.
            var rowDiff = m_supplyReturnData.Rows.Count - count;
            for (int i = 0; i < rowDiff; i++)
            {
                DataRow row = m_supplyReturnData.Rows[m_supplyReturnData.Rows.Count - 1];
                m_supplyReturnData.Rows.Remove(row);
            }
        }



        /// <summary>
        /// Command names are matched exactly and an unknown name is ignored. Any exception thrown
        /// by a handler is reported through the application's MessageLibrary and goes no further.
        /// </summary>
        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            try
            {
                if (args.CommandName == "UpdateRowCount")
                {
                    updateRowCount(args.Data); 
                }
                else if (args.CommandName == "AutoDistributeData")
                {
                    autoDistribute(args.Data);
                }
                else if(args.CommandName == "UpdateData")
                {
                    applyData();
                }
                else if(args.CommandName == "RestoreData")
                {
                    restoreData();
                }
                else if(args.CommandName == "UpdateUnit")
                {
                    updateUnit(args.Data);
                }
            }
            catch(Exception e)
            {
                var message = (MessageLibrary)this.CoolSimApplication["Messages"];
                message.AddException(e, Context);
            }
        }

        private void updateUnit(Dictionary<string , object> data)
        {
            // Nothing changes unless the data holds a Unit key with a string value.
            if(data.ContainsKey("Unit"))
            {
                if(data["Unit"] is string)
                {
                    string unit = Convert.ToString(data["Unit"]);
                    // The previous unit is saved first because the table pass converts from
                    // m_lastLengthUnit to m_lengthUnit. It keeps that old unit afterwards, so rows
                    // that updateRowCount adds later are also converted from it. An unknown unit
                    // string maps to M.
                    m_lastLengthUnit = m_lengthUnit;
                    m_lengthUnit = getLengthUnitEnum(unit);
                    updateDataTableWithRespectToUnit();
                }
            }
        }

        private void updateDataTableWithRespectToUnit()
        {
            // Converts every cell of columns 1 to 4 in place, skipping the row-number column.
            // Choosing the unit already in use still runs the conversion, with the same from and
            // to unit.
            for (int i = 0; i < m_supplyReturnData.Rows.Count; i++)
            {
                for (int j = 1; j <= 4; j++)
                {
                    try
                    {
                        double val = Convert.ToDouble(m_supplyReturnData.Rows[i][j]);
                        double newVal = base.GetDisplayStringForUnits(val , "Length", getLengthUnitString(m_lastLengthUnit) ,  getLengthUnitString(m_lengthUnit));
                        m_supplyReturnData.Rows[i][j] = newVal;
                    }
                    catch
                    {
                        // The first cell that fails to convert ends the whole pass, so the cells
                        // visited before it hold the new unit and the rest keep the old one.
                        return;
                    }
                }
            }
        }

        /// <summary>
        /// Writes the working table to the PDU; the apply methods convert each cell from
        /// m_lengthUnit to meters.
        /// </summary>
        private void applyData()
        {
            try
            {
                if(m_airFlow == AirFlow.SUPPLY)
                {
                    applySupplyData(m_supplyReturnData);
                }else if(m_airFlow == AirFlow.RETURN)
                {
                    applyReturnData(m_supplyReturnData);
                }               
            }
            catch(Exception e)
            {
                // Failures from either apply method arrive here already replaced by the same
                // generic message.
                throw new Exception("Invalid Input Data");
            }
        }

        private void restoreData()
        {
            try
            {
                // m_originalData was captured in meters, so setting M makes the apply methods
                // convert from meters to meters.
                m_lengthUnit = LengthUnit.M;
                if(m_airFlow == AirFlow.SUPPLY)
                {
                    applySupplyData(m_originalData);
                }else if(m_airFlow == AirFlow.RETURN)
                {
                    applyReturnData(m_originalData);
                }
            }
            catch(Exception e)
            {
                throw new Exception("Error occured during restoring Data.\n" + e.Message);
            }
        }

        /// <summary>
        /// Clears every return on the PDU and then recreates them in row order: table row k becomes
        /// return index k, and the row-number column is not read.
        /// </summary>
        private void applyReturnData(DataTable dataTable)
        {
            try
            {
                m_pdu.Returns.ClearAll();
                int index = 0;
                foreach (DataRow row in dataTable.Rows)
                {
                    // Columns 1 to 4 are read by position, so they must keep the order that
                    // populateData created. A non-numeric cell throws after ClearAll, and only the
                    // rows before it are written back.
                    double originXValue = Convert.ToDouble(row[1]);
                    double originZValue = Convert.ToDouble(row[2]);
                    double WidthValue = Convert.ToDouble(row[3]);
                    double DepthValue = Convert.ToDouble(row[4]);

                    double originX = base.GetDisplayStringForUnits(originXValue, "Length", getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));
                    double originZ = base.GetDisplayStringForUnits(originZValue, "Length", getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));
                    double Width = base.GetDisplayStringForUnits(WidthValue, "Length", getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));
                    double Depth = base.GetDisplayStringForUnits(DepthValue, "Length", getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));

                    // The position is set before the translation update for the same index, and
                    // both receive sizes in meters.
                    m_pdu.SetReturnPosition(index, originX, originZ, Width, Depth, Context);
                    m_pdu.UpdateReturnTranslation(index, Context);
                    index += 1;
                }
            }
            catch(Exception e)
            {
                throw new Exception("Invalid Input Data");
            }
        }

        private void applySupplyData(DataTable dataTable)
        {
            try
            {
                // Same sequence as applyReturnData, for supplies: clear all, then one
                // SetSupplyPosition and one UpdateSupplyTranslation per row, in table order.
                m_pdu.Supplies.ClearAll();
                int index = 0;
                foreach(DataRow row in dataTable.Rows)
                {
                    Double originXValue = Convert.ToDouble(row[1]);
                    Double originZValue = Convert.ToDouble(row[2]);
                    Double WidthValue = Convert.ToDouble(row[3]);
                    Double DepthValue = Convert.ToDouble(row[4]);

                    double originX = base.GetDisplayStringForUnits(originXValue , "Length", getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));
                    double originZ = base.GetDisplayStringForUnits(originZValue , "Length", getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));
                    double Width = base.GetDisplayStringForUnits(WidthValue , "Length", getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));
                    double Depth = base.GetDisplayStringForUnits(DepthValue , "Length", getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));

                    m_pdu.SetSupplyPosition(index, originX, originZ, Width, Depth, Context);
                    m_pdu.UpdateSupplyTranslation(index, Context);
                    index += 1;
                }
            }
            catch(Exception e)
            {
                throw new Exception("Invalid Input Data");
            }
            
        }

        private void autoDistribute(Dictionary<string , object> data)
        {
            // The number of openings to lay out is the current row count, so an UpdateRowCount
            // sent earlier decides how many the PDU distributes.
            int pduCountIO = m_supplyReturnData.Rows.Count;
            // Positions come back from the PDU in meters, so when the table is reloaded below,
            // addNewRow must convert from M into the table's current unit.
            m_lastLengthUnit = LengthUnit.M;
            if(m_airFlow == AirFlow.SUPPLY)
            {               
                // The PDU distributes and updates the openings itself. The table is then rebuilt
                // from the PDU, which replaces any edits not yet applied and renumbers the rows
                // from 1.
                m_pdu.AutoDistributeSupplies(pduCountIO , Context);
                m_pdu.AutoUpdateSupplies(pduCountIO, Context);
                loadSupplyData(m_supplyReturnData , true);
            }else if(m_airFlow == AirFlow.RETURN)
            {
                m_pdu.AutoDistributeReturns(pduCountIO , Context);
                m_pdu.AutoUpdateReturns(pduCountIO , Context);
                loadReturnData(m_supplyReturnData , true);
            }
        }

        /// <summary>
        /// Takes dataTable as an argument and fills it with Rows containing Origin X, Origin Z , Width(X) and Depth(Z) values Suply Data from PDU
        /// </summary>
        /// <param name="dataTable"></param>
        private void loadSupplyData(DataTable dataTable, bool convertToPrefferedUnit)
        {
            try
            {
                // Only the rows are cleared, so the table keeps the columns set in populateData.
                dataTable.Rows.Clear();
                int numberOfSupplies = m_pdu.Supplies.Count;
                // With no supplies the table still gets one placeholder row, so a successful load
                // never leaves it empty; this is what lets populateData's row check pass.
                if(numberOfSupplies > 0)
                {
                    for (int index = 0; index < numberOfSupplies; index++)
                    {
                        // Each position list supplies the four values in the order given on
                        // addNewRow; the row number is generated, not taken from the PDU.
                        List<double> rowData = m_pdu.GetSupplyPosition(index, Context);
                        addNewRow(rowData, dataTable, convertToPrefferedUnit);
                    }
                }
                else
                {
                    List<double> rowData = new List<double>() { 0.0, 0.0, m_defaultVal, m_defaultVal };
                    addNewRow(rowData, dataTable, convertToPrefferedUnit);
                }
            }
            catch(Exception e)
            {
                throw new Exception("Invalid Input Data");
            }            
        }


        /// <summary>
        /// Takes dataTable as an argument and fills it with Rows containing Origin X, Origin Z , Width(X) and Depth(Z) values Return Data from PDU
        /// </summary>
        /// <param name="dataTable"></param>
        private void loadReturnData(DataTable dataTable, bool convertToPrefferedUnit)
        {
            // Unlike loadSupplyData this has no try block, so its exceptions keep their own
            // message until a caller replaces it.
            dataTable.Rows.Clear();
            int numberOfReturns = m_pdu.Returns.Count;
            if (numberOfReturns > 0)
            {
                for (int i = 0; i < numberOfReturns; i++)
                {
                    var rowData = m_pdu.GetReturnPosition(i, Context);
                    addNewRow(rowData, dataTable, convertToPrefferedUnit);
                }
            }
            else
            {
                // Same placeholder rule as loadSupplyData: no returns gives one row with zero
                // offsets and the default size.
                List<double> rowData = new List<double>() { 0.0, 0.0, m_defaultVal, m_defaultVal };
                addNewRow(rowData, dataTable, convertToPrefferedUnit);
            }
        }

        /// <summary>
        /// Loads Data from PDU to DataTable and then triggers the Chart Drawing mechanism by firing model changed event from the UpdateAndShowDialog Command.
        /// </summary>
        private void populateData()
        {
            try
            {
                // Both tables are created anew on each call, discarding any earlier rows.
                m_supplyReturnData = new DataTable();
                m_originalData = new DataTable();
                // Front-flow units label the second axis Y, while upflow, downflow and every other
                // flow type use Z. Both tables always get identical columns, so rows from
                // m_originalData are read by the same positions.
                if (m_pdu.Flow == PDU.FlowType.Frontflow)
                {
                    m_supplyReturnData.Columns.Add("Sr. No.");
                    m_supplyReturnData.Columns.Add("Offset(X)");
                    m_supplyReturnData.Columns.Add("Offset(Y)");
                    m_supplyReturnData.Columns.Add("Dimension(X)");
                    m_supplyReturnData.Columns.Add("Dimension(Y)");

                    m_originalData.Columns.Add("Sr. No.");
                    m_originalData.Columns.Add("Offset(X)");
                    m_originalData.Columns.Add("Offset(Y)");
                    m_originalData.Columns.Add("Dimension(X)");
                    m_originalData.Columns.Add("Dimension(Y)");
                }
                else if (m_pdu.Flow == PDU.FlowType.Upflow || m_pdu.Flow == PDU.FlowType.Downflow)
                {
                    m_supplyReturnData.Columns.Add("Sr. No.");
                    m_supplyReturnData.Columns.Add("Offset(X)");
                    m_supplyReturnData.Columns.Add("Offset(Z)");
                    m_supplyReturnData.Columns.Add("Dimension(X)");
                    m_supplyReturnData.Columns.Add("Dimension(Z)");

                    m_originalData.Columns.Add("Sr. No.");
                    m_originalData.Columns.Add("Offset(X)");
                    m_originalData.Columns.Add("Offset(Z)");
                    m_originalData.Columns.Add("Dimension(X)");
                    m_originalData.Columns.Add("Dimension(Z)");
                }
                else
                {
                    m_supplyReturnData.Columns.Add("Sr. No.");
                    m_supplyReturnData.Columns.Add("Offset(X)");
                    m_supplyReturnData.Columns.Add("Offset(Z)");
                    m_supplyReturnData.Columns.Add("Dimension(X)");
                    m_supplyReturnData.Columns.Add("Dimension(Z)");

                    m_originalData.Columns.Add("Sr. No.");
                    m_originalData.Columns.Add("Offset(X)");
                    m_originalData.Columns.Add("Offset(Z)");
                    m_originalData.Columns.Add("Dimension(X)");
                    m_originalData.Columns.Add("Dimension(Z)");
                }

                if (m_airFlow == AirFlow.SUPPLY)
                {
                    // With m_lengthUnit at M and m_lastLengthUnit still M, the original copy is
                    // stored in meters. The unit is then switched to the preferred one, and the
                    // same PDU data is loaded again, converted from meters.
                    m_lengthUnit = LengthUnit.M;
                    loadSupplyData(m_originalData, true);
                    // A preferred unit string that getLengthUnitEnum does not match falls back to
                    // M.
                    string preferredUnit = this.CoolSimApplication.GetPreferredUnitsForQuantity("Length", Context);
                    m_lengthUnit = getLengthUnitEnum(preferredUnit);
                    loadSupplyData(m_supplyReturnData, true);
                }else if(m_airFlow == AirFlow.RETURN)
                {
                    m_lengthUnit = LengthUnit.M;
                    loadReturnData(m_originalData, true);
                    string preferredUnit = this.CoolSimApplication.GetPreferredUnitsForQuantity("Length", Context);
                    m_lengthUnit = getLengthUnitEnum(preferredUnit);
                    loadReturnData(m_supplyReturnData, true);
                }

                // The dialog is opened only through this event; the table passed is the live
                // m_supplyReturnData, and Unit tells the view which unit string labels it.
                if(m_supplyReturnData.Rows.Count > 0)
                {
                    string airflowString = (m_airFlow == AirFlow.SUPPLY) ? "Supply" : "Return";
                    Dictionary<string, object> data = new Dictionary<string, object>()
                    {
                        {"DataTable" , m_supplyReturnData },
                        {"DialogType" , airflowString},
                        {"Unit" , getLengthUnitString(m_lengthUnit)}
                    };
                    CommandEventArgs args = CreateCommandEventArgs("UpdateAndShowDialog" , data);
                    FireModelPropertyChanged(this, args);
                }
            }
            catch (Exception e)
            {
                // Inner messages are kept here, but Load replaces this exception with its own
                // generic one.
                throw new Exception("Error initiating PDU Supplies and Returns\n" + e.Message);
            }            
        }

        /// <summary>
        /// Matching is exact and case-sensitive; an unlisted or null string gives M.
        /// </summary>
        private LengthUnit getLengthUnitEnum(string unitString)
        {
            LengthUnit lengthUnit;
            switch (unitString)
            {
                case "m":
                    lengthUnit = LengthUnit.M;
                    break;

                case "cm":
                    lengthUnit = LengthUnit.CM;
                    break;

                case "mm":
                    lengthUnit = LengthUnit.MM;
                    break;

                case "ft":
                    lengthUnit = LengthUnit.FT;
                    break;

                case "in":
                    lengthUnit = LengthUnit.IN;
                    break;

                case "U":
                    lengthUnit = LengthUnit.U;
                    break;

                default:
                    lengthUnit = LengthUnit.M;
                    break;
            }
            return lengthUnit;
        }

        /// <summary>
        /// Adds new row to the DataTable using th eprovided data in the list.( List index 0 -> origin X , 1-> origin Z, 2 -> Width or Length(X) and 3 -> Depth or Width(Z)) 
        /// </summary>
        /// <param name="rowData"></param>
        /// <param name="dataTable"></param>
        private void addNewRow(List<double> rowData, DataTable dataTable, bool convertToPrefferedUnit)
        {
            try
            {
                DataRow row = dataTable.NewRow();
                for(int i = 0; i < rowData.Count; i++)
                {
                    // Column 0 gets the next position number once per row: 1 for an empty table, 3
                    // when two rows already exist.
                    if(i == 0)
                    {
                        row[i] = dataTable.Rows.Count + 1;
                    }
                    // List value i goes to column i + 1, converted from m_lastLengthUnit to
                    // m_lengthUnit. A list longer than four values runs past the five columns and
                    // throws.
                    Double value = Convert.ToDouble(rowData[i]);
                    LengthUnit prefferedLengthUnit = m_lengthUnit;
                    LengthUnit tableUnit = m_lastLengthUnit;
                    row[i + 1] = base.GetDisplayStringForUnits(value, "Length" , getLengthUnitString(tableUnit) , getLengthUnitString(prefferedLengthUnit));
                }                
                // The row joins the table only after every cell is set, so a failure leaves the
                // table unchanged.
                dataTable.Rows.Add(row);
            }
            catch(Exception e)
            {
                throw new Exception("Invalid Input Data");
            }            
        }

        /// <summary>
        /// Inverse of getLengthUnitEnum for all six members; the blank default is reached only by
        /// values outside the enum.
        /// </summary>
        private string getLengthUnitString(LengthUnit unit)
        {
            string unitString;
            switch (unit)
            {
                case LengthUnit.M:
                    unitString = "m";
                    break;

                case LengthUnit.CM:
                    unitString = "cm";
                    break;

                case LengthUnit.MM:
                    unitString = "mm";
                    break;

                case LengthUnit.FT:
                    unitString = "ft";
                    break;

                case LengthUnit.IN:
                    unitString = "in";
                    break;

                case LengthUnit.U:
                    unitString = "U";
                    break;

                default:
                    unitString = " ";
                    break;
            }
            return unitString;
        }
    }
}
