/*
 * Describes a library table as a document with two column groups, one for database fields and one
 * for expression fields, plus a filter tree under the "Filter" entry. AddColumn and
 * AddScriptableColumn fill the groups, and GetColumn looks columns up by name across them.
 * GetCellValue either returns raw DataTable cells and column labels or runs a column's expression
 * through the current application, with variables built by GetVariables. GetProcessedTable ties it
 * together: it builds an output DataTable whose columns carry display metadata and whose cells
 * come from GetCellValue, so values are formatted and localized.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Linq;

using FirebirdSql.Data.FirebirdClient;

using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;
using System.ComponentModel;

namespace Welvoro.Comm.Containers
{
    /// <summary>
    /// Only group containers and the filter are stored as children here; documents are passed on to
    /// the parent library.
    /// </summary>
    public class LibraryTableComm : DocumentComm, ILibraryTableComm
    {
        /// <summary>
        /// Comma-separated list of field names, kept as one string.
        /// </summary>
        private string m_displayFields = "GUID,Name,Type,CreationDate,ModificationDate";
        private bool m_hasTableCreated = false;
        private bool m_canRemoveCatalog = true;

        private string m_TableNameShort;
        public string TableNameShort
        {
            get { return m_TableNameShort; }
            set { m_TableNameShort = value; }
        }

        [StatePropertyAttribute(FieldTypes.Text)]
        [Category("LibraryTableComm"), Description("The default field names to display.")]
        public virtual string DisplayFields
        {
            get { return m_displayFields; }
            set { m_displayFields = value; }
        }

        [StatePropertyAttribute(FieldTypes.Boolean)]
        [Category("LibraryTableComm"), Description("Has been created.")]
        public virtual bool HasCreatedTable
        {
            get { return m_hasTableCreated; }
            set { m_hasTableCreated = value; }
        }

        [StatePropertyAttribute(FieldTypes.Boolean)]
        [Category("LibraryTableComm"), Description("Can remove catalog.")]
        public virtual bool CanRemoveCatalog
        {
            get { return m_canRemoveCatalog; }
            set { m_canRemoveCatalog = value; }
        }

        /// <summary>
        /// The cast indexer relies on the constructor having added these entries under these exact
        /// names.
        /// </summary>
        public virtual IDataColumnGroupContainer DatabaseFieldsGroup { get { return (IDataColumnGroupContainer)this["DatabaseFieldsGroup"]; } }
        public virtual IDataColumnGroupContainer ExpressionFieldsGroup { get { return (IDataColumnGroupContainer)this["ExpressionFieldsGroup"]; } }

        /// <summary>
        /// Created on first read, so callers never get a missing filter container.
        /// </summary>
        public IContainerComm Filter
        {
            get
            {
                if (!Contains("Filter"))
                {
                    Add("Filter", new CatalogFilterContainer());
                }
                return (IContainerComm)this["Filter"];
            }
        }

        public LibraryTableComm() : base()
        {
            // Read only for its side effect, so the filter container exists before the two column
            // groups are added.
            IContainerComm filterContainer = Filter;
            FilterFields = "Type";
            Add("DatabaseFieldsGroup", new DataColumnGroupContainer());
            Add("ExpressionFieldsGroup", new DataColumnGroupContainer());
        }

        public override void Add(ICommBase itemComm, int insertAt)
        {
            // Column groups and the "Filter" item become children of this table. A document goes
            // to the parent library's InsertInLibrary under this table's name, but only when the
            // parent is an ILibraryComm. Any other item is not added.
            if (itemComm is IDataColumnGroupContainer || itemComm.Name.Equals("Filter"))
            {
                base.Add(itemComm, insertAt);
            }
            else if (itemComm is IDocumentComm && Parent is ILibraryComm)
            {
                ((ILibraryComm)Parent).InsertInLibrary(this.Name, (IDocumentComm)itemComm, CurrentContext);
            }
        }

        /// <summary>
        /// Accepts every document even though Add only places one when the parent is a library.
        /// </summary>
        public override bool CanAddObject(ICommBase itemComm)
        {
            return itemComm is IDataColumnGroupContainer || itemComm.Name.Equals("Filter") || itemComm is IDocumentComm;
        }

        /// <summary>
        /// Walks or builds a path of nested containers under Filter, one level per value; for
        /// ["A","B"] it reuses Filter/A if present and creates Filter/A/B if not.
        /// </summary>
        public virtual void AddFilterItem(List<string> values)
        {
            IContainerComm curr = Filter;
            foreach (string name in values)
            {
                if (curr.Contains(name)) { curr = (IContainerComm)curr[name]; }
                else
                {
                    IContainerComm newComm = new SimpleContainerComm();
                    newComm.Name = name;
                    curr.Add(newComm);
                    curr = newComm;
                }
            }
        }
        /// <summary>
        /// Passes an empty quantity, so GetCellValue(object) will not format this column's floats.
        /// </summary>
        public virtual void AddColumn(string name, string fieldName, FieldTypes type)
        {
            AddColumn(name, fieldName, type, "");
        }
        /// <summary>
        /// Emits one dictionary per column across all groups; "FieldName" and "Description" both
        /// carry the column's Description, which AddColumn sets to the field name.
        /// </summary>
        public virtual List<Dictionary<string, object>> GetColumnInfo(ICommContext context)
        {
            List<Dictionary<string, object>> columnArray = new List<Dictionary<string, object>>();
            IEnumerable<IDataColumnGroupContainer> groups = GetCommChildren<IDataColumnGroupContainer>(false);
            foreach (IDataColumnGroupContainer group in groups)
            {
                foreach (IDataColumnComm column in group.GetCommChildren<IDataColumnComm>(false))
                {
                    Dictionary<string, object> columnInfo = new Dictionary<string, object>();
                    columnInfo["Name"] = column.Name;
                    columnInfo["ProperShortName"] = GetProperShortFieldName(column.Description);
                    columnInfo["ProperName"] = GetProperFieldName(column.Description);
                    columnInfo["Description"] = column.Description;
                    columnInfo["FieldName"] = column.Description;
                    columnInfo["Label"] = column.Label;
                    columnInfo["FieldType"] = column.DataType;
                    columnInfo["Expression"] = column.Expression;
                    columnInfo["HeadingExpression"] = column.HeadingExpression;
                    columnInfo["ColumnFilterExpression"] = column.ColumnFilterExpression;

                    columnInfo["ColumnSize"] = column.ColumnSize;
                    columnInfo["PreferredPosition"] = column.PreferredPosition;
                    columnInfo["Quantity"] = column.Quantity;
                    columnInfo["Units"] = column.Units;

                    columnArray.Add(columnInfo);
                }
            }
            return columnArray;
        }

        /// <summary>
        /// Updates the column in place if the name exists, so properties not set here, such as an
        /// expression, are kept. Label and Description both take fieldName.
        /// </summary>
        public virtual void AddColumn(string name, string fieldName, FieldTypes type, string quantity)
        {
            DataColumnComm newCol = null;
            if (DatabaseFieldsGroup.Contains(name)) { newCol = (DataColumnComm)DatabaseFieldsGroup[name]; }
            else
            {
                newCol = new DataColumnComm();
                newCol.Name = name;
                DatabaseFieldsGroup.Add(newCol);
            }
            newCol.DataType = type;
            newCol.Label = fieldName;
            newCol.Description = fieldName;
            newCol.Quantity = quantity;
        }

        /// <summary>
        /// Same update-or-create rule as AddColumn, but in ExpressionFieldsGroup. The variable list
        /// is stored comma-joined and split again in runGenericExpression.
        /// </summary>
        public virtual void AddScriptableColumn(string name, string fieldName, FieldTypes type, string expression, string expressionVariable, CellExpressionParseType expressionType, string headingExpression, string headingExpressionVariable, CellExpressionParseType headingExpressionType, List<string> variables, string filterExpression, ICommContext context)
        {
            DataColumnComm newCol = null;
            if (ExpressionFieldsGroup.Contains(name)) { newCol = (DataColumnComm)ExpressionFieldsGroup[name]; }
            else
            {
                newCol = new DataColumnComm();
                newCol.Name = name;
                ExpressionFieldsGroup.Add(newCol);
            }
            newCol.DataType = type;
            newCol.Label = fieldName;
            newCol.Expression = expression;
            newCol.ExpressionVariable = expressionVariable;
            newCol.ExpressionParseType = expressionType;
            newCol.Description = fieldName;
            newCol.HeadingExpression = headingExpression;
            newCol.HeadingExpressionVariable = headingExpressionVariable;
            newCol.HeadingExpressionParseType = headingExpressionType;
            newCol.ColumnFilterExpression = filterExpression;
            newCol.AdditionalExpressionVariables = StringUtilities.JoinByComma(variables);

        }

        /// <summary>
        /// Starts from a copy of extras, then sets fixed keys that overwrite any extras of the same
        /// names. Each requested variable is read from the row only if its short name is a column
        /// of data; otherwise it is left out.
        /// </summary>
        public virtual Dictionary<string, object> GetVariables(DataTable data, int rowId, Dictionary<string, object> extras, List<string> columnVariables, ICommContext context)
        {
            DataRow dataRow = data.Rows[rowId];
            Dictionary<string, object> varHash = new Dictionary<string, object>(extras);
            varHash["rawRowData"] = dataRow;
            varHash["context"] = context;
            varHash["table"] = this;
            varHash["app"] = context.CurrentMainApplication;
            varHash["rowId"] = rowId;
            varHash["rawInputTable"] = data;
            foreach (string sVar in columnVariables)
            {
                string newVar = StringUtilities.GetFinalProperShortName(sVar);
                // The key drops spaces, dots and underscores: "Part_No. A" becomes "PartNoA".
                string removedSpaces = sVar.Replace(" ", "").Replace(".", "").Replace("_", "");

                if (data.Columns.Contains(newVar))
                {
                    varHash[removedSpaces] = dataRow[newVar];
                }
            }
            return varHash;
        }
        /// <summary>
        /// The heading comes from GetCellValue with row -1, then is localized with the column's
        /// Description as the lookup context.
        /// </summary>
        public virtual string GetColumHeading(DataTable data, string columnName, ICommContext context)
        {
            string headingText = GetCellValue<string>(data, -1, columnName, context);
            IDataColumnComm col = GetColumn(columnName, context);
            return context.CurrentMainApplication.GetDataSystem(context).GetLocalizationItem(headingText, true, col.Description, "", "", -1, "", context);
        }

        /// <summary>
        /// Variables are layered in this order: the column's own from col.GetVariables, then the
        /// row and table values from GetVariables, then columnName last, so it wins any clash.
        /// </summary>
        protected virtual T runGenericExpression<T>(DataTable data, IDataColumnComm col, int rowId, string expression, string expressionReturnVariableName, CellExpressionParseType parseType, ICommContext context)
        {
            List<string> columnVariables = StringUtilities.SplitByComma(col.AdditionalExpressionVariables);
            Dictionary<string, object> extraHash = col.GetVariables(new Dictionary<string, object>(), context);
            Dictionary<string, object> varHash = GetVariables(data, rowId, extraHash, columnVariables, context);
            // "Unit No. 2" becomes "UnitNo2"; unlike GetVariables, underscores are kept.
            varHash["columnName"] = col.Name.Replace(" ", "").Replace(".", "");

            if (parseType == CellExpressionParseType.ExpressionReturnValue)
            {
                // The expression argument is what runs, so headings use their own expression.
                return context.CurrentApplication.RunGenericExpression<T>(expression, varHash, context);
            }
            else
            {
                // For other parse types, the result is read from the named variable the expression
                // sets.
                return context.CurrentApplication.RunGenericExpression<T>(expression, varHash, expressionReturnVariableName, context);
            }
        }


        /// <summary>
        /// Row -1 selects the heading instead of a data row.
        /// </summary>
        public virtual T GetCellValue<T>(DataTable data, int rowId, string columnName, ICommContext context)
        {
            IDataColumnComm col = GetColumn(columnName, context);           
            if (rowId == -1)
            {
                if (col.HeadingExpressionParseType == CellExpressionParseType.ExpressionReturnValue || col.HeadingExpressionParseType == CellExpressionParseType.ExpressionSetVariableAsReturn)
                {
                    if (!string.IsNullOrEmpty(col.HeadingExpression))
                    {
                        // For a set-variable heading, the result is read from the heading
                        // expression's variable name.
                        return this.runGenericExpression<T>(data, col, rowId, col.HeadingExpression, (col.HeadingExpressionParseType == CellExpressionParseType.ExpressionSetVariableAsReturn) ? col.HeadingExpressionVariable : string.Empty, col.HeadingExpressionParseType, context);
                    }
                }
                // Used when the heading has no expression or another parse type; the label is cast
                // straight to T.
                return (T)(object)(col.Label);
            }
            DataRow dataRow = data.Rows[rowId];
            // An expression column with text computes the cell; otherwise the raw cell is used
            // below.
            if (col.ExpressionParseType == CellExpressionParseType.ExpressionReturnValue || col.ExpressionParseType == CellExpressionParseType.ExpressionSetVariableAsReturn)
            {
                if (!string.IsNullOrEmpty(col.Expression))
                {
                    return this.runGenericExpression<T>(data, col, rowId, col.Expression, col.ExpressionVariable, col.ExpressionParseType, context);
                }
            }
            // A column defined only in the table and absent from data yields default(T).
            if (!data.Columns.Contains(columnName)) return default(T);
            return (T)dataRow[columnName];
        }

        /// <summary>
        /// Post-processes the raw value: floats on a column with a Quantity become a preferred
        /// display string, and string headings (row -1) are localized.
        /// </summary>
        public virtual object GetCellValue(DataTable data, int rowId, string columnName, ICommContext context)
        {
            IDataColumnComm col = GetColumn(columnName, context);
            object value = GetCellValue<object>(data, rowId, columnName, context);
            if (!string.IsNullOrEmpty(col.Quantity) && value is float)
            {
                return context.CurrentMainApplication.GetPreferredDisplayString((float)value, col.Quantity, context);
            }
            else if (rowId == -1 && value is string)
            {
                return context.CurrentMainApplication.GetDataSystem(context).GetLocalizationItem((string)value, true, col.Description, "", "", -1, "", context);
            }
            return value;
        }
        /// <summary>
        /// Groups are searched in the order GetCommChildren yields them, and the first group
        /// holding the name wins. Returns null when no group has it.
        /// </summary>
        public virtual IDataColumnComm GetColumn(string shortFieldName, ICommContext context)
        {
            IEnumerable<IDataColumnGroupContainer> groups = GetCommChildren<IDataColumnGroupContainer>(false);

            foreach (IDataColumnGroupContainer group in groups)
            {
                if (group.Contains(shortFieldName))
                {
                    return (IDataColumnComm)group[shortFieldName];
                }
            }
            return null;
        }
        public virtual bool HasColumn(string shortFieldName, ICommContext context)
        {
            return (GetColumn(shortFieldName, context) != null);
        }

        /// <summary>
        /// Hidden names come first, then displayed ones, with duplicates removed. Names that match
        /// no column are skipped. Each kept column is marked with IsHidden and naming metadata, and
        /// its caption comes from GetColumHeading. Each input row then produces one output row of
        /// GetCellValue results.
        /// </summary>
        public virtual DataTable GetProcessedTable(DataTable input, List<string> hidden, List<string> display, ICommContext context)
        {
            DataTable inputTranslated = new DataTable();
            List<string> lstDisplay = new List<string>(hidden);
            lstDisplay.AddRange(display);
            lstDisplay = DataUtilities.RemoveDuplicates(lstDisplay);
            DataColumn dataColumn;
            int count = 0;
            int hiddenLength = hidden.Count;
            foreach (string disCol in lstDisplay)
            {
                // count is raised for every listed name, skipped ones included, so the hidden
                // boundary stays on the hidden names.
                bool isHidden = count++ < hiddenLength;
                string disColShort = StringUtilities.GetFinalProperShortName(disCol);
                IDataColumnComm col = GetColumn(disColShort, context);
                DataColumn dataCol = input.Columns[disColShort];
                if (col != null)
                {
                    if (dataCol != null)
                    {
                        // A column with a Quantity becomes string-typed, because GetCellValue
                        // returns its floats as display strings.
                        Type dataType = String.IsNullOrEmpty(col.Quantity) ? dataCol.DataType : typeof(string);
                        dataColumn = new DataColumn(dataCol.ColumnName, dataType, dataCol.Expression, dataCol.ColumnMapping);
                        dataColumn.ExtendedProperties.Add("IsHidden", isHidden);
                        dataColumn.ExtendedProperties.Add("FieldName", disCol);
                        dataColumn.ExtendedProperties.Add("ProperName", GetProperFieldName(disCol));
                        dataColumn.ExtendedProperties.Add("ProperShortName", GetProperShortFieldName(disCol));
                        dataColumn.ExtendedProperties.Add("ColumnName", dataCol.ColumnName);
                        dataColumn.Caption = GetColumHeading(input, col.Name, context);

                        inputTranslated.Columns.Add(dataColumn);
                    }
                    else
                    {
                        // This column exists only in the table, so its type comes from the
                        // column's DataType and its DataColumn expression from
                        // ColumnFilterExpression.
                        dataColumn = new DataColumn(col.Name, DataUtilities.GetMappedType(col.DataType), col.ColumnFilterExpression);
                        dataColumn.ExtendedProperties.Add("IsHidden", isHidden);
                        dataColumn.ExtendedProperties.Add("FieldName", disCol);
                        dataColumn.ExtendedProperties.Add("ProperName", GetProperFieldName(disCol));
                        dataColumn.ExtendedProperties.Add("ProperShortName", GetProperShortFieldName(disCol));
                        dataColumn.ExtendedProperties.Add("ColumnName", col.Name);
                        dataColumn.Caption = GetColumHeading(input, col.Name, context);

                        inputTranslated.Columns.Add(dataColumn);
                    }
                }
            }
            // count is the input row index; after each add it equals the output row count, which
            // is the next input index, since one output row is added per input row.
            count = 0;
            foreach (object obj in input.Rows)
            {
                DataRow inRow = (DataRow)obj;
                var outRow = new List<object>();
                foreach (string disCol in lstDisplay)
                {
                    string disColShort = GetProperShortFieldName(disCol);
                    IDataColumnComm col = GetColumn(disColShort, context);
                    // Only names that became output columns add a value, so each value lines up
                    // with the column order built above.
                    if (inputTranslated.Columns[disColShort] != null)
                        outRow.Add(GetCellValue(input, count, col.Name, context));
                }
                inputTranslated.Rows.Add(outRow.ToArray());
                count = inputTranslated.Rows.Count;
            }
            return inputTranslated;
        }

    }
}
