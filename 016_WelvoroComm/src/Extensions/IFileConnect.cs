/*
 * Connection settings: a settable scratch location and a read-only container folder.
 */
namespace Welvoro.Comm.Extensions {
  public interface IFileConnect {
    string Scratch { get; set; }
    string ContainerFolder { get; }
  }
}
