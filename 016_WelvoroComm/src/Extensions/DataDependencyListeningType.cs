/*
 * Bit flags choosing which changes a dependency listens for.
 */
using System;

namespace Welvoro.Comm.Extensions {
  [Flags]
  public enum DataDependencyListeningType {
    /// <summary>
    /// All is zero, so a HasFlag(All) test is true for any value.
    /// </summary>
    All = 0,
    Basic = 1,
    Browsable = 2,
    SubMinor = 4,
    ChildrenAdd = 8,
    ChildrenRemove = 16,
    /// <summary>
    /// Value 18: ChildrenRemove (16) plus Browsable (2).
    /// </summary>
    CustomPropertyCollection = ChildrenRemove + Browsable
  }
}
