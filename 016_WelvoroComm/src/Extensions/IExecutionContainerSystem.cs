using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using System.Collections.Generic;

namespace Welvoro.Comm.Extensions {
  /// <summary>
  /// An ExecutionContainerSystem is used when there are serveral transformation 
  /// plugins.  It provides the central resource for providing ways
  /// to handle containters that all execution systems can use
  /// </summary>
  public interface IExecutionContainerSystem : ISpecSystem {
    /// <summary>
    /// The generic overloads limit playback to one IExecutionContainer type.
    /// </summary>
    void Play(ICommBase obj, ICommContext context);
    void Play<T>(ICommBase obj, ICommContext context) where T : IExecutionContainer;    
    bool CanPlayType(string type);
    bool CanPlayType<T>(string type) where T : IExecutionContainer;

    List<T> GetExecutionContainers<T>() where T : IExecutionContainer;

    /// <summary>
    /// Whether a cache entry exists depends on both cacheKey and props, while GetCachedObject takes
    /// only the key.
    /// </summary>
    bool HasCachedObject(string cacheKey, List<CBPair<string, string>> props );
    string GetCachedObject(string cacheKey);
    /// <summary>
    /// Stores resultId under cacheKey together with props.
    /// </summary>
    void CacheObject(string cacheKey, string resultId, List<CBPair<string, string>> props );
  }
}
