/*
 * Contract for an expression node that has source text and evaluates itself against a context,
 * returning an object.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Expressions {
  public interface IExpressionBase : IContainerComm {
    string Text { get; }

    object Execute(ICommContext context);
  }
}
