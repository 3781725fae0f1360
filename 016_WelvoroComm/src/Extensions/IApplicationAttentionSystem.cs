/*
 * Plugin system that stores and serves attention documents, addressed by a category string and a
 * state test. Every generic method is limited to IDocumentComm types. Reads return a dictionary of
 * document lists keyed by string, either for one category and test or for all active documents.
 * Documents can be added, refreshed, attached, detached and removed for a category and test, and
 * GetAttentionContainers exposes the untyped containers that serve them.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using System.Collections.Generic;

namespace Welvoro.Comm.Extensions {
  public interface IApplicationAttentionSystem : IPluginableSystem {
    Dictionary<string, List<T>> GetAttentionDocuments<T>(string category, IStateApplierTest test, bool resolve, ICommContext context) where T : IDocumentComm;
    /// <summary>
    /// Takes the same arguments as AddAttentionDocuments and returns a bool verdict for that
    /// document list.
    /// </summary>
    bool CanAddAttentionDocument<T>(string category, IStateApplierTest test, List<T> docs, ICommContext context) where T : IDocumentComm;
    void AddAttentionDocuments<T>(string category, IStateApplierTest test, List<T> docs, ICommContext context) where T : IDocumentComm;
    void RefreshDocuments<T>(string category, IStateApplierTest test, ICommContext context) where T : IDocumentComm;
    Dictionary<string, List<T>> GetAllActiveAttentionDocuments<T>(ICommContext context) where T : IDocumentComm;

    List<IApplicationAttentionContainer> GetAttentionContainers<T>(string category, IStateApplierTest test, ICommContext context) where T : IDocumentComm;
    void AttachAttentionDocuments<T>(string category, IStateApplierTest test, ICommContext context) where T : IDocumentComm;
    void DetachAttentionDocuments<T>(string category, IStateApplierTest test, ICommContext context) where T : IDocumentComm;
    void RemoveAttentionDocuments<T>(string category, IStateApplierTest test, ICommContext context) where T : IDocumentComm;
  }
}
