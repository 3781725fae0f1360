/*
 * Container that compiles its scripts against a given context.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions {
  public interface ICompileScript : IContainerComm {
    void CompileScripts(ICommContext context);
  }
}
