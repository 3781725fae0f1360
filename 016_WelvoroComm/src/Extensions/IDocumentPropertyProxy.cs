/*
 * Document that proxies the properties of the document named by DocumentId: it fetches that holder
 * and can add missing properties, remove unknown ones, push values back or update its values.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions {
  public interface IDocumentPropertyProxy : IDocumentComm {
    string DocumentId { get; set; }
    IDocumentPropertyProxyHolder GetDocumentObject(ICommContext context);

    void AddMissingProperties(ICommContext context);
    void RemoveUnknownProperties(ICommContext context);
    void PushPropertyValuesBack(ICommContext context);
    void UpdatePropertyValues(ICommContext context);
  }
}
