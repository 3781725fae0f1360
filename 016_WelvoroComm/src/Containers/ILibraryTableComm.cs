/*
 * Declares one library table's schema and view. It has database and expression column groups,
 * display and filter settings, and column creation. It also has helpers that read cells from a
 * DataTable row, build the variables for a row, and process an input table with hidden and display
 * column lists.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;

namespace Welvoro.Comm.Containers
{
	public interface ILibraryTableComm : IDocumentComm, IGuidComm, IVersionedComm, IContainerComm, ICommBase, ICloneable, IEnumerable<ICommBase>, IEnumerable, IFileConnect
	{
		IDataColumnGroupContainer DatabaseFieldsGroup { get; }

		IDataColumnGroupContainer ExpressionFieldsGroup { get; }

		bool HasCreatedTable { get; set; }

		bool CanRemoveCatalog { get; set; }

		string DisplayFields { get; set; }

		string TableNameShort { get; set; }

		IContainerComm Filter { get; }

		void AddFilterItem(List<string> values);

		void AddColumn(string name, string fieldName, Welvoro.Comm.Base.FieldTypes type);

		/// <summary>
		/// The overloads differ only by the extra quantity string.
		/// </summary>
		void AddColumn(string name, string fieldName, Welvoro.Comm.Base.FieldTypes type, string quantity);

		/// <summary>
		/// The cell and the heading each take their own expression, variable name and
		/// CellExpressionParseType, followed by a variables list and a filter expression.
		/// </summary>
		void AddScriptableColumn(string name, string fieldName, Welvoro.Comm.Base.FieldTypes type, string expression, string expressionVariable, CellExpressionParseType expressionType, string headingExpression, string headingExpressionVariable, CellExpressionParseType headingExpressionType, List<string> variables, string filterExpression, ICommContext context);

		/// <summary>
		/// A cell is addressed by DataTable, rowId and column name; the generic form returns T, the
		/// other object.
		/// </summary>
		T GetCellValue<T>(DataTable data, int rowId, string columnName, ICommContext context);

		object GetCellValue(DataTable data, int rowId, string columnName, ICommContext context);

		DataTable GetProcessedTable(DataTable input, List<string> hidden, List<string> display, ICommContext context);

		/// <summary>
		/// Builds a dictionary for one row from the table, with the extras dictionary and the
		/// column variable names passed in.
		/// </summary>
		Dictionary<string, object> GetVariables(DataTable data, int rowId, Dictionary<string, object> extras, List<string> columnVariables, ICommContext context);

		List<Dictionary<string, object>> GetColumnInfo(ICommContext context);

		/// <summary>
		/// Columns are looked up by short field name, and HasColumn answers the same question as a
		/// bool.
		/// </summary>
		IDataColumnComm GetColumn(string shortFieldName, ICommContext context);

		bool HasColumn(string shortFieldName, ICommContext context);
	}
}
