/*
 * Counterpart of IDocumentPropertyProxy: a document holding a proxy path, a flag for using the
 * proxy handler, and a getter for its proxy.
 */
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions {
  public interface IDocumentPropertyProxyHolder : IDocumentComm {
    string DocumentProxyPath { get; set; }
    bool UseDocumentProxyHandler { get; set; }
    IDocumentPropertyProxy GetDocumentProxyObject(ICommContext context);
   }
}
