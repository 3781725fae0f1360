/*
 * Expression node with a settable Left child and its operator text; IExpressionOp adds a Right
 * child to make a binary node.
 */
namespace Welvoro.Comm.Expressions {
  public interface IExpressionGroup : IExpressionBase {
    IExpressionBase Left { get; set; }
    string OperatorText { get; }
  }
}
