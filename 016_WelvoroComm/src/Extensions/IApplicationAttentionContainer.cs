using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using System.Collections.Generic;

namespace Welvoro.Comm.Extensions {
  /// <summary>
  /// This is the basic untyped attention container.  Actual Attention
  /// Containers should implement the Typed container or better yet one of the 
  /// non-standard containers that implments ICatagorizedAttentionContainer.
  /// Both will have their own distinct search needs
  /// </summary>
  public interface IApplicationAttentionContainer : IExecutionContainer {
    /// <summary>
    /// ApplicationAttentionStatus and IsPendingUpdate are separate members. Setting one does not
    /// update the other unless the implementation links them.
    /// </summary>
    ApplicationAttentionStatusType ApplicationAttentionStatus { get; set; }
    bool IsPendingUpdate { get; set; }
    bool IsSorted { get; set; }
    /// <summary>
    /// SortKeys and SortDirections are parallel strings. Keep their entries in the same order and
    /// count.
    /// </summary>
    string SortKeys { get; set; }
    string SortDirections { get; set; }

    /// <summary>
    /// These untyped members take a non-generic test group, so they can be used without knowing the
    /// document type.
    /// </summary>
    void HandleAttentionRefresh(string subgroup, IStateApplierTestGroup test, ICommContext context);
    void Invalidate(string subgroup, IStateApplierTestGroup test, ICommContext context);
    void Remove(string subgroup, IStateApplierTestGroup test, ICommContext context);
    /// <summary>
    /// Returns the raw dependency records. GetResolvedDependencies returns the documents behind
    /// them instead.
    /// </summary>
    List<IDataDependencyComm> GetDependencies(string subgroup, IStateApplierTestGroup test, ICommContext context);
    List<IDocumentComm> GetResolvedDependencies(string subgroup, IStateApplierTestGroup test, ICommContext context);
    List<IStateApplierTestGroup> GetAllTestGroups(ICommContext context);
  }

  /// <summary>
  /// Typed container. T limits requests, updates and test groups to one IDocumentComm type.
  /// </summary>
  public interface IApplicationAttentionContainer<T>
    : IApplicationAttentionContainer
    where T : IDocumentComm {
    /// <summary>
    /// Returns the matching documents as List&lt;T&gt;. HandleAttentionUpdate accepts a list of the
    /// same type back.
    /// </summary>
    List<T> HandleAttentionRequest(string subgroup, IStateApplierTestGroup<T> test, ICommContext context);
    void HandleAttentionUpdate(string subgroup, IStateApplierTestGroup<T> test, List<T> docs, ICommContext context);
    /// <summary>
    /// Overloads the untyped GetDependencies and differs only in taking a typed test group.
    /// </summary>
    List<IDataDependencyComm> GetDependencies(string subgroup, IStateApplierTestGroup<T> test, ICommContext context);
    List<IStateApplierTestGroup<T>> GetTestGroups(ICommContext context);
  }
}
