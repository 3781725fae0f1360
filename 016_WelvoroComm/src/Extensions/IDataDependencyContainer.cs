/*
 * Dependency that itself holds named dependencies, optionally in groups. Paired overloads address
 * an entry either within a group or by name alone, to refresh one entry, refresh all of them or
 * detach one.
 */
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions {
  public interface IDataDependencyContainer
    : IDataDependencyComm {
    void AddDependencyContainer(string group, ICommContext context);
    void RefreshDependency(string group, string name, ICommContext context);
    void RefreshDependency(string name, ICommContext context);
    void RefreshAllDependencies(string group, ICommContext context);
    void RefreshAllDependencies(ICommContext context);
    void DetachDependency(string group, string name, ICommContext context);
    void DetachDependency(string name, ICommContext context);
  }

  /// <summary>
  /// Typed variant joining the container with IDataDependencyComm&lt;T&gt;;
  /// AddDependencyContainer&lt;T0&gt; has its own unconstrained type parameter, separate from T.
  /// </summary>
  public interface IDataDependencyContainer<T>
    : IDataDependencyContainer,
      IDataDependencyComm<T>
    where T : IDocumentComm {
    void AddDependencyContainer<T0>(string name, ICommContext context);
  }
}
