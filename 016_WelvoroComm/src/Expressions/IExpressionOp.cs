/*
 * Binary expression node: it inherits Left and OperatorText from the group and adds the Right
 * operand.
 */
namespace Welvoro.Comm.Expressions {
  public interface IExpressionOp : IExpressionGroup {
    IExpressionBase Right { get; set; }
  }
}
