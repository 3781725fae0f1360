/*
 * Result status of a cached object; the default, zero, is Unknown.
 */
namespace Welvoro.Comm.Extensions {
  public enum CacheObjectStatus {
     Unknown = 0,
     Failed = 1,
     Passed = 2
	}
}
