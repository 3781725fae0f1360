namespace Welvoro.Comm.Extensions {
  // Types of data fed into system
  public enum DataSystemTypes { 
    /// <summary>
    /// Default is 0. The data-system overloads that take no type may rely on it.
    /// </summary>
    Default = 0,
    Lightweight = 1,
    DocumentReference = 2,
    SearchResult = 3,
    EventHookup = 4,
    RawData = 5
  }
}
