/*
 * Cell definition for tabular data: label, data type, width, quantity and units, plus an
 * expression whose parse mode and result variable say how a value is produced from an input
 * object. It is cloneable, and the value can be read as a string or as a typed result.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using System;
using System.Collections.Generic;

namespace Welvoro.Comm.Extensions {
  public interface IDataCellComm : IContainerComm, ICloneable {
    int MaxWidth { get; set; }
    FieldTypes DataType { get; set; }
    string Label { get; set; }
    string Quantity { get; set; }
    string Units { get; set; }
    string Expression { get; set; }
    string ExpressionVariable { get; set; }
    CellExpressionParseType ExpressionParseType { get; set; }
    /// <summary>
    /// Further variable names beyond ExpressionVariable, held in one string.
    /// </summary>
    string AdditionalExpressionVariables { get; set; }

    string GetCellValue(ICommBase input, ICommContext context);
    Dictionary<string, object> GetVariables(Dictionary<string, object> extras, ICommContext context);
    /// <summary>
    /// Typed form of GetCellValue for the same input and context.
    /// </summary>
    T GetCellValue<T>(ICommBase input, ICommContext context);
  }
}
