/*
 * Modes a value expression can be rendered in; Normal, zero, is the default.
 */
namespace Welvoro.Comm.Expressions {
  public enum ValueRenderType {
    Normal = 0,
    VariableReplacementOnly = 1,
    Scripted = 2,
    Templated = 3
  }
}
