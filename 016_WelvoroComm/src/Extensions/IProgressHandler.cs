/*
 * Holds a progress range and the current value within it.
 */
namespace Welvoro.Comm.Extensions {
 public interface IProgressHandler {
    int ProgressMaximum { get; set; }
    int ProgressMinimum { get; set; }
    int ProgressValue { get; set; }
  }
}
