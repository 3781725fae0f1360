/*
 * Leaf expression holding a raw Value and an Identifier, with a ValueRenderType that selects how
 * GetParsedValue renders it for a context.
 */
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Expressions {
  public interface IExpressionValue : IExpressionBase {
    string Value { get; set; }
    string Identifier { get; set; }
    ValueRenderType ValueType { get; set; }

    string GetParsedValue(ICommContext context);
  }
}
