/*
 * Kinds of change a dependency can report, from property edits through child changes to the data
 * closing.
 */
namespace Welvoro.Comm.Extensions {
  public enum DataDependencyChangeType {
    PropertyChanged = 0,
    ChildrenChanged = 1,
    ChildAdded = 2,
    ChildRemoved = 3,
    DataClosed = 4
  }
}
