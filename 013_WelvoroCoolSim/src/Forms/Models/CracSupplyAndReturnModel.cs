/*
 * Backs the dialog that edits the supply or return openings of one Crac as a table of offsets and
 * sizes. Load reads the Crac and airflow choice from the context; populateData builds
 * m_originalData with metres as the display unit, kept for restoring, and m_supplyReturnData in
 * the preferred length unit, sent to the view with UpdateAndShowDialog. Later view commands arrive
 * through HandleCommandEvent and edit that table or write it back to the Crac in metres.
 * m_lengthUnit is the unit the table holds and m_lastLengthUnit the unit each conversion starts
 * from, so both must be set before rows are added or converted.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Graphics;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Forms.Models
{
    public class CracSupplyAndReturnModel : ModelBase
    {
        /// <summary>
        /// Stays UNKNOWN until Load finds a string AirFlow item.
        /// </summary>
        private enum AirFlow
        {
            SUPPLY,
            RETURN,
            UNKNOWN
        }

        /// <summary>
        /// getLengthUnitString and getLengthUnitEnum map these to and from the application's unit
        /// strings.
        /// </summary>
        private enum LengthUnit
        {
            M,
            CM,
            MM,
            FT,
            IN,
            U
        }

        /// <summary>
        /// Unit of the numbers currently held in m_supplyReturnData.
        /// </summary>
        private LengthUnit m_lengthUnit;
        /// <summary>
        /// Source unit for conversions in addNewRow and updateDataTableWithRespectToUnit; it starts
        /// as M, the enum's first value, and is set back to M before rows are built from Crac
        /// positions or default values.
        /// </summary>
        private LengthUnit m_lastLengthUnit;
        private AirFlow m_airFlow = AirFlow.UNKNOWN;
        private Crac m_crac = null;

        /// <summary>
        /// Column 0 is a 1-based serial number; columns 1 to 4 hold two offsets and two sizes.
        /// </summary>
        private DataTable m_supplyReturnData = null;
        /// <summary>
        /// Snapshot taken at load time with metres as the target unit; restoreData writes it back
        /// to the Crac.
        /// </summary>
        private DataTable m_originalData = null;

        /// <summary>
        /// Size given to the placeholder row when the Crac has no openings and to rows added by a
        /// larger row count; it is converted from M like any other value.
        /// </summary>
        private readonly double m_defaultVal = 0.25;

        /// <summary>
        /// Ends the long-operation wait indicator as soon as the model is built, through the nested
        /// StandardFormViewSpec subclass.
        /// </summary>
        public CracSupplyAndReturnModel(ICommContext context)
            : base(context)
        {
            var useWaitingCursor = new UseWaitingCursor();
            useWaitingCursor.StopWaiting(context);
        }

        public override void Load()
        {
            try
            {
                // The catch below replaces every exception, including the detailed one from
                // populateData, with the same generic message.
                object data = Context.GetDataItem("SelectedCRAC");
                if ((data as Crac) != null)
                {
                    m_crac = (data as Crac);
                }
                object selectedAirFlow = Context.GetDataItem("AirFlow");
                if (selectedAirFlow is string)
                {
                    string air = (selectedAirFlow as string);
                    // Only the exact string Supply selects supplies; any other string selects
                    // returns.
                    m_airFlow = (air == "Supply") ? AirFlow.SUPPLY : AirFlow.RETURN;
                }
                if (m_crac == null || m_airFlow == AirFlow.UNKNOWN)
                    throw new Exception("Invalid Input Data");

                populateData();
            }
            catch (Exception)
            {
                throw new Exception("Invalid Input Data");
            }
        }

        /// <summary>
        /// Dispatches view commands by name; unknown names are ignored, and any exception goes to
        /// the application's Messages library instead of propagating.
        /// </summary>
        public override void HandleCommandEvent(Welvoro.CoolSim.Forms.Controllers.IView sender, Welvoro.Comm.Commands.CommandEventArgs args)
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
                else if (args.CommandName == "UpdateData")
                {
                    applyData();
                }
                else if (args.CommandName == "RestoreData")
                {
                    restoreData();
                }
                else if (args.CommandName == "UpdateUnit")
                {
                    updateUnit(args.Data);
                }
            }
            catch (Exception e)
            {
                MessageLibrary msgLib = (MessageLibrary)base.CoolSimApplication["Messages"];
                msgLib.AddException(e, this.Context);
            }

        }

        /// <summary>
        /// Column labels come from the flow type: Frontflow, and Upflow facing along Z, use X and
        /// Y; Upflow facing along X uses Z and Y; any other flow uses X and Z. The labels only name
        /// columns, since values are stored and read by position.
        /// </summary>
        private void populateData()
        {
            try
            {
                m_supplyReturnData = new DataTable();
                m_originalData = new DataTable();

                if (m_crac.Flow == Crac.FlowType.Frontflow)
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
                else if (m_crac.Flow == Crac.FlowType.Upflow)
                {
                    if (m_crac.FrontFlowDirection.Z.Value == -1 || m_crac.FrontFlowDirection.Z.Value == 1)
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
                    else if (m_crac.FrontFlowDirection.X.Value == -1 || m_crac.FrontFlowDirection.X.Value == 1)
                    {
                        m_supplyReturnData.Columns.Add("Sr. No.");
                        m_supplyReturnData.Columns.Add("Offset(Z)");
                        m_supplyReturnData.Columns.Add("Offset(Y)");
                        m_supplyReturnData.Columns.Add("Dimension(Z)");
                        m_supplyReturnData.Columns.Add("Dimension(Y)");
                        m_originalData.Columns.Add("Sr. No.");
                        m_originalData.Columns.Add("Offset(Z)");
                        m_originalData.Columns.Add("Offset(Y)");
                        m_originalData.Columns.Add("Dimension(Z)");
                        m_originalData.Columns.Add("Dimension(Y)");
                    }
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

                // Both loads convert from m_lastLengthUnit: with the target set to M first, the
                // snapshot is filled in metres, then the preferred unit is set for the display
                // table, so this order decides each table's unit.
                if (m_airFlow == AirFlow.SUPPLY)
                {
                    m_lengthUnit = LengthUnit.M;
                    loadSupplyData(m_originalData, true);

                    // Getting Preferred Unit for Length
                    string lengthUnit = base.CoolSimApplication.GetPreferredUnitsForQuantity("Length", Context);
                    // Unrecognised preferred-unit strings fall back to metres.
                    m_lengthUnit = getLengthUnitEnum(lengthUnit);

                    loadSupplyData(m_supplyReturnData, true);
                }
                else if (m_airFlow == AirFlow.RETURN)
                {
                    m_lengthUnit = LengthUnit.M;
                    loadReturnData(m_originalData, true);

                    // Getting Preferred Unit for Length
                    string lengthUnit = base.CoolSimApplication.GetPreferredUnitsForQuantity("Length", Context);
                    m_lengthUnit = getLengthUnitEnum(lengthUnit);

                    loadReturnData(m_supplyReturnData, true);
                }

                // When this line is reached the table has at least one row, because a Crac without
                // openings gets a placeholder row and load failures throw before here.
                if (m_supplyReturnData.Rows.Count > 0)
                {
                    // Show Dialog With Data
                    String airFlow = (m_airFlow == AirFlow.SUPPLY) ? "Supply" : "Return";
                    // The dictionary holds a reference to m_supplyReturnData, not a copy.
                    Dictionary<string, object> newData = new Dictionary<string, object>()
                    {
                        {"DataTable", m_supplyReturnData},
                        {"DialogType", airFlow},
                        {"Unit", getLengthUnitString(m_lengthUnit)}
                    };
                    CommandEventArgs args = CreateCommandEventArgs("UpdateAndShowDialog", newData);
                    FireModelPropertyChanged(this, args);
                }
            }
            catch (Exception e)
            {
                throw new Exception("Error initiating CRAC Supplies and Returns\n" + e.Message);
            }
        }

        /// <summary>
        /// Clears dataTable first so serial numbers restart at 1, then adds one row per return
        /// opening, or a single placeholder row at offset 0, 0 sized m_defaultVal when there are
        /// none.
        /// </summary>
        private void loadReturnData(DataTable dataTable, bool convertToPrefferedUnit)
        {
            dataTable.Rows.Clear();

            int cnt = m_crac.Returns.Count;
            if (cnt > 0)
            {
                for (int idx = 0; idx < cnt; ++idx)
                {
                    List<double> inData = m_crac.GetReturnPosition(idx, Context);
                    addNewRow(inData, dataTable, convertToPrefferedUnit);
                }
            }
            else
            {
                List<double> data = new List<double>();
                data.Add(0.0);
                data.Add(0.0);
                data.Add(m_defaultVal);
                data.Add(m_defaultVal);
                addNewRow(data, dataTable, convertToPrefferedUnit);
            }
        }

        /// <summary>
        /// Supply counterpart of loadReturnData, with every failure turned into the generic input
        /// error.
        /// </summary>
        private void loadSupplyData(DataTable dataTable, bool convertToPrefferedUnit)
        {
            try
            {
                dataTable.Rows.Clear();

                int cnt = m_crac.Supplies.Count;
                if (cnt > 0)
                {
                    for (int idx = 0; idx < cnt; ++idx)
                    {
                        List<double> inData = m_crac.GetSupplyPosition(idx, Context);
                        addNewRow(inData, dataTable, convertToPrefferedUnit);
                    }
                }
                else
                {
                    List<double> data = new List<double>();
                    data.Add(0.0);
                    data.Add(0.0);
                    data.Add(m_defaultVal);
                    data.Add(m_defaultVal);
                    addNewRow(data, dataTable, convertToPrefferedUnit);
                }
            }
            catch (Exception)
            {
                throw new Exception("Invalid Input Data");
            }
        }

        /// <summary>
        /// Column 0 gets the new row's 1-based position; each value goes to the column after its
        /// index, converted from m_lastLengthUnit to m_lengthUnit. Four values fill columns 1 to 4;
        /// a table with fewer columns throws, and the error is rethrown as the generic input error.
        /// </summary>
        private void addNewRow(List<double> rowData, DataTable dataTable, bool convertToPrefferedUnit)
        {
            try
            {
                DataRow newRow = dataTable.NewRow();
                for (int idx = 0; idx < rowData.Count; ++idx)
                {
                    if (idx == 0)
                        newRow[idx] = (dataTable.Rows.Count + 1);
                    double val = Convert.ToDouble(rowData[idx]);
                    newRow[idx + 1] = GetDisplayStringForUnits(val, "Length", getLengthUnitString(m_lastLengthUnit), getLengthUnitString(m_lengthUnit));
                }
                dataTable.Rows.Add(newRow);
            }
            catch (Exception)
            {
                throw new Exception("Invalid Input Data");
            }
        }

        /// <summary>
        /// Writes entries of four values (offset, offset, size, size) into the Crac stored under
        /// CRAC after clearing its supplies, only when the dialog edits supplies. Values are passed
        /// without unit conversion.
        /// </summary>
        private void applyCracSupplyDataToCrac(List<List<double>> inData, bool converToDefaultUnit)
        {
            try
            {
                Crac crac = (Crac)Context.GetDataItem("CRAC");

                if (m_airFlow == AirFlow.SUPPLY)
                {
                    crac.Supplies.ClearAll();
                }

                for (int idx = 0; idx < inData.Count; ++idx)
                {
                    if (m_airFlow == AirFlow.SUPPLY)
                    {
                        crac.SetSupplyPosition(idx, inData[idx][0], inData[idx][1], inData[idx][2], inData[idx][3], Context);
                        crac.UpdateSupplyTranslation(idx, Context);
                    }
                }
            }
            catch (Exception)
            {
                throw new Exception("Invalid Input Data");
            }
        }

        /// <summary>
        /// Return counterpart of applyCracSupplyDataToCrac, acting only when the dialog edits
        /// returns.
        /// </summary>
        private void applyCracReturnDataToCrac(List<List<double>> inData, bool convert)
        {
            try
            {
                Crac crac = (Crac)Context.GetDataItem("CRAC");

                if (m_airFlow == AirFlow.RETURN)
                {
                    crac.Returns.ClearAll();
                }

                for (int idx = 0; idx < inData.Count; ++idx)
                {
                    if (m_airFlow == AirFlow.RETURN)
                    {
                        crac.SetReturnPosition(idx, inData[idx][0], inData[idx][1], inData[idx][2], inData[idx][3], Context);
                        crac.UpdateReturnTranslation(idx, Context);
                    }
                }
            }
            catch (Exception)
            {
                throw new Exception("Invalid Input Data");
            }
        }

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
                // Reached only for values outside the declared members.
                default:
                    unitString = " ";
                    break;
            }
            return unitString;
        }

        /// <summary>
        /// Inverse of getLengthUnitString; any other string, including null, becomes M.
        /// </summary>
        private LengthUnit getLengthUnitEnum(string unitString)
        {
            LengthUnit unit;
            switch (unitString)
            {
                case "m":
                    unit = LengthUnit.M;
                    break;
                case "cm":
                    unit = LengthUnit.CM;
                    break;
                case "mm":
                    unit = LengthUnit.MM;
                    break;
                case "ft":
                    unit = LengthUnit.FT;
                    break;
                case "in":
                    unit = LengthUnit.IN;
                    break;
                case "U":
                    unit = LengthUnit.U;
                    break;
                default:
                    unit = LengthUnit.M;
                    break;
            }
            return unit;
        }

        /// <summary>
        /// Rebuilds m_supplyReturnData from raw values without unit conversion; each list needs one
        /// value for every column after the serial number.
        /// </summary>
        private void loadDataToTable(List<List<double>> inData)
        {
            try
            {
                m_supplyReturnData.Rows.Clear();
                foreach (List<double> vals in inData)
                {
                    DataRow newRow = m_supplyReturnData.NewRow();
                    newRow[0] = (m_supplyReturnData.Rows.Count + 1);
                    for (int idx = 1; idx < m_supplyReturnData.Columns.Count; ++idx)
                    {
                        newRow[idx] = vals[idx - 1];
                    }
                    m_supplyReturnData.Rows.Add(newRow);
                }
            }
            catch (Exception)
            {
                throw new Exception("Invalid Input Data");
            }
        }

        #region Events

        /// <summary>
        /// Missing or non-int RowCount values are ignored, and a count equal to the current one
        /// adds nothing.
        /// </summary>
        private void updateRowCount(Dictionary<string, object> data)
        {
            if (data.ContainsKey("RowCount"))
            {
                if (data["RowCount"] is int)
                {
                    int curCount;
                    int newCnt = (int)data["RowCount"];
                    if (newCnt < m_supplyReturnData.Rows.Count)
                    {
                        // Shrinking removes rows from the end, so the remaining serial numbers
                        // stay 1 to newCnt.
                        setMaxRowCount(newCnt);
                    }
                    else
                    {
                        curCount = (newCnt - (m_supplyReturnData.Rows.Count));
                        // New rows carry default values given in metres, so the conversion source
                        // is set to M to show them in the display unit.
                        m_lastLengthUnit = LengthUnit.M;
                        for (int idx = 0; idx < curCount; ++idx)
                        {
                            List<double> newData = new List<double>();
                            newData.Add(0.0);
                            newData.Add(0.0);
                            newData.Add(m_defaultVal);
                            newData.Add(m_defaultVal);
                            addNewRow(newData, m_supplyReturnData, true);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Example: 5 rows and count 3 removes row 5, then row 4.
        /// </summary>
        private void setMaxRowCount(int count)
        {
            int rows = (m_supplyReturnData.Rows.Count - count);
            for (int idx = 0; idx < rows; ++idx)
            {
                DataRow row = m_supplyReturnData.Rows[(m_supplyReturnData.Rows.Count - 1)];
                m_supplyReturnData.Rows.Remove(row);
            }
        }

        /// <summary>
        /// Lets the Crac lay out as many openings as the table has rows, then rebuilds the table
        /// from the Crac. With three rows, both Crac calls get 3 and the table is reloaded with
        /// three entries.
        /// </summary>
        private void autoDistribute(Dictionary<string, object> data)
        {
            int rowCount = m_supplyReturnData.Rows.Count;

            // Crac positions are converted from metres into the display unit when the table is
            // reloaded.
            m_lastLengthUnit = LengthUnit.M;
            if (m_airFlow == AirFlow.SUPPLY)
            {
                m_crac.AutoDistributeSupplies(rowCount, Context);
                m_crac.AutoUpdateSupplies(rowCount, Context);
                loadSupplyData(m_supplyReturnData, true);
            }
            else if (m_airFlow == AirFlow.RETURN)
            {
                m_crac.AutoDistributeReturns(rowCount, Context);
                m_crac.AutoUpdateReturns(rowCount, Context);
                loadReturnData(m_supplyReturnData, true);
            }

        }

        private void updateUnit(Dictionary<string, object> data)
        {
            if (data.ContainsKey("Unit"))
            {
                if (data["Unit"] is string)
                {
                    string unit = Convert.ToString(data["Unit"]);
                    // The old unit must be saved before m_lengthUnit changes, because the
                    // conversion reads both.
                    m_lastLengthUnit = m_lengthUnit;
                    m_lengthUnit = getLengthUnitEnum(unit);
                    updateDataTableWithRespectToUnit();
                }
            }
        }

        /// <summary>
        /// Converts columns 1 to 4 of every row from m_lastLengthUnit to m_lengthUnit, e.g. with
        /// source m and target cm after cm is chosen. The first cell that fails to convert ends the
        /// pass without an error, leaving earlier cells converted and later cells in the old unit.
        /// </summary>
        private void updateDataTableWithRespectToUnit()
        {
            for (int row = 0; row < m_supplyReturnData.Rows.Count; ++row)
            {
                for (int col = 1; col <= 4; ++col)
                {
                    try
                    {
                        double val = Convert.ToDouble(m_supplyReturnData.Rows[row][col]);
                        double newVal = GetDisplayStringForUnits(val, "Length", getLengthUnitString(m_lastLengthUnit), getLengthUnitString(m_lengthUnit));
                        m_supplyReturnData.Rows[row][col] = newVal;
                    }
                    catch
                    {
                        return;
                    }
                }
            }
        }

        /// <summary>
        /// Supplies are cleared first so row n becomes supply n; each of columns 1 to 4 is
        /// converted from the display unit to metres before SetSupplyPosition, then that opening's
        /// translation is updated.
        /// </summary>
        private void applySupplyData(DataTable dataTable)
        {
            try
            {
                m_crac.Supplies.ClearAll();

                int rowCnt = 0;
                foreach (DataRow row in dataTable.Rows)
                {
                    // Values are read by column position, so these variables hold whichever axes
                    // the column labels name.
                    double offsetX = Convert.ToDouble(row[1]);
                    double offsetY = Convert.ToDouble(row[2]);
                    double sizeX = Convert.ToDouble(row[3]);
                    double sizeY = Convert.ToDouble(row[4]);

                    double newOffsetX = GetDisplayStringForUnits(offsetX, "Length", getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));
                    double newOffsetY = GetDisplayStringForUnits(offsetY, "Length", getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));
                    double newSizeX = GetDisplayStringForUnits(sizeX, "Length", getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));
                    double newSizeY = GetDisplayStringForUnits(sizeY, "Length", getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));

                    m_crac.SetSupplyPosition(rowCnt, newOffsetX, newOffsetY, newSizeX, newSizeY, Context);
                    m_crac.UpdateSupplyTranslation(rowCnt, Context);
                    ++rowCnt;
                }
            }
            catch (Exception)
            {
                throw new Exception("Invalid Input Data");
            }
        }

        /// <summary>
        /// Return counterpart of applySupplyData, with the same column order and conversion to
        /// metres.
        /// </summary>
        private void applyReturnData(DataTable dataTable)
        {
            try
            {
                m_crac.Returns.ClearAll();

                int rowCnt = 0;
                foreach (DataRow row in dataTable.Rows)
                {
                    double offsetX = Convert.ToDouble(row[1]);
                    double offsetY = Convert.ToDouble(row[2]);
                    double sizeX = Convert.ToDouble(row[3]);
                    double sizeY = Convert.ToDouble(row[4]);

                    double newOffsetX = GetDisplayStringForUnits(offsetX, "Length", getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));
                    double newOffsetY = GetDisplayStringForUnits(offsetY, "Length", getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));
                    double newSizeX = GetDisplayStringForUnits(sizeX, "Length", getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));
                    double newSizeY = GetDisplayStringForUnits(sizeY, "Length", getLengthUnitString(m_lengthUnit), getLengthUnitString(LengthUnit.M));

                    m_crac.SetReturnPosition(rowCnt, newOffsetX, newOffsetY, newSizeX, newSizeY, Context);
                    m_crac.UpdateReturnTranslation(rowCnt, Context);
                    ++rowCnt;
                }
            }
            catch (Exception)
            {
                throw new Exception("Invalid Input Data");
            }
        }

        /// <summary>
        /// m_lengthUnit must still be the unit the table holds, since both apply methods convert
        /// from it.
        /// </summary>
        private void applyData()
        {
            try
            {
                if (m_airFlow == AirFlow.SUPPLY)
                {
                    applySupplyData(m_supplyReturnData);
                }
                else if (m_airFlow == AirFlow.RETURN)
                {
                    applyReturnData(m_supplyReturnData);
                }
            }
            catch (Exception)
            {
                throw new Exception("Invalid Input Data");
            }
        }

        /// <summary>
        /// m_originalData was filled in metres, so the display unit is set to metres to make the
        /// conversion below an identity. The shown unit is put back afterwards, so m_lengthUnit
        /// still matches the unit the view shows.
        /// </summary>
        private void restoreData()
        {
            // The finally block restores this unit even when writing the snapshot fails.
            LengthUnit shownUnit = m_lengthUnit;
            try
            {
                m_lengthUnit = LengthUnit.M;
                if (m_airFlow == AirFlow.SUPPLY)
                {
                    applySupplyData(m_originalData);
                }
                else if (m_airFlow == AirFlow.RETURN)
                {
                    applyReturnData(m_originalData);
                }
            }
            catch (Exception e)
            {
                throw new Exception("Error occured during restoring Data.\n" + e.Message);
            }
            finally
            {
                m_lengthUnit = shownUnit;
            }
        }

        #endregion

        /// <summary>
        /// Exists only so the constructor can call fireEndLongOperationEvent.
        /// </summary>
        private class UseWaitingCursor : StandardFormViewSpec
        {
            public void StopWaiting(ICommContext context)
            {
                fireEndLongOperationEvent(context);
            }
        }
    }
}
