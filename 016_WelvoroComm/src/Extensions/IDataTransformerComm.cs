/*
 * Execution container that also carries a virtual path and name and a local data path.
 */
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions {
  public interface IDataTransformerComm : IExecutionContainer {
    string VirtualPath { get; set; }
    string VirtualName { get; set; }
    string LocalDataPath { get; set; }
  }
}
