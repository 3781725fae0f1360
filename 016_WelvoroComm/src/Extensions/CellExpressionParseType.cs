/*
 * How a cell or heading expression is parsed: as one expression, as statements or as a file,
 * either returning a value, setting a variable as the return, or returning nothing.
 */
namespace Welvoro.Comm.Extensions {
  public enum CellExpressionParseType {
    None =0,
    ExpressionReturnValue = 1,
    ExpressionSetVariableAsReturn = 2,
    StatementsSetVariableAsReturn = 3,
    StatementsNoReturn = 4,
    FileSetVariableAsReturn = 5,
    FileNoReturn = 6 
  }
}
