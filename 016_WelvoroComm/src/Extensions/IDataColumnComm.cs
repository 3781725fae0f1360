/*
 * Column definition that extends a data cell with size, preferred position, sorting and a filter
 * expression, and gives the heading its own expression, variable and parse mode.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions {

  public interface IDataColumnComm 
    : IDataCellComm {
    float ColumnSize { get; set; }
    int PreferredPosition { get; set; }
    string HeadingExpression { get; set; }
    string HeadingExpressionVariable { get; set; }
    CellExpressionParseType HeadingExpressionParseType { get; set; }
    bool CanSort { get; set; }
    string ColumnFilterExpression { get; set; }

    /// <summary>
    /// Produces the column heading text for the given context.
    /// </summary>
    string GetHeadingLabel(ICommContext context);
  }
}
