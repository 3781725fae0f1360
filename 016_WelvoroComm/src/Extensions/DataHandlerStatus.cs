/*
 * State of a data handler; Uninitialized, zero, is the default value.
 */
namespace Welvoro.Comm.Extensions {
  public enum DataHandlerStatus {
    Uninitialized = 0,
    Unchanged = 1,
    Changed = 2,
    ChangedError = 3
  }
}
