/*
 * Access kinds passed to IAuthComm.IsAuthenticated; Unknown, zero, is the default.
 */
namespace Welvoro.Comm.Extensions {
  public enum AuthType {
    Unknown = 0,
    ReadWrite = 1,
    Write = 2,
    Read = 3
  }
}
