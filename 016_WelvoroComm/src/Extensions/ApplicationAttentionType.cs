/*
 * Attention kinds; CustomType is 1000, set apart from StandardType at zero.
 */
namespace Welvoro.Comm.Extensions {
  public enum ApplicationAttentionType {
    StandardType = 0,
    CustomType = 1000
  }
}
