/*
 * Lifecycle state of a data dependency; Disabled, zero, is the default.
 */
namespace Welvoro.Comm.Extensions {
  public enum DataDependencyStatus {
    Disabled = 0,
    UpToDate = 1,
    OutOfDate = 2,
    Unreachable = 3,
    Retired = 4
  }
}
