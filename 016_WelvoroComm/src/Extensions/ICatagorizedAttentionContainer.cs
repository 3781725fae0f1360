using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Extensions {
  // There are certain types of containers that do not require the typed search  
  // we want to do all containers should derive from this one of the 
  public interface ICatagorizedAttentionContainer 
    : IApplicationAttentionContainer {

    /// <summary>
    /// The category string selects this container without the typed search.
    /// </summary>
    string Category { get; set; }
  }

  /// <summary>
  /// The typed form, for containers that answer requests for documents of type T.
  /// </summary>
  public interface ICatagorizedAttentionContainer<T>
    : ICatagorizedAttentionContainer, IApplicationAttentionContainer<T>
    where T : IDocumentComm {
  }
}
