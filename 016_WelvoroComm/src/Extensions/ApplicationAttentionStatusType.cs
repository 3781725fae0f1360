/*
 * Status of an attention container; zero, Unknown, is the default value.
 */
namespace Welvoro.Comm.Extensions {
  public enum ApplicationAttentionStatusType {
    Unknown = 0,
    Disabled = 1,
    IsUpToDate = 2,
    IsPendingUpdate =3
  }
}
