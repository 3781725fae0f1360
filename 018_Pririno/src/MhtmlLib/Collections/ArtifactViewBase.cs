/*
 * Defines the contract that artifact views over a GraphCollection implement: lookup by string key
 * or by index, add, clear and count. Subclasses reach the shared graph through Graph, which is
 * never null because the constructor rejects null.
 */
using System;

using Pririno.MhtmlLib.Media;
using Pririno.MhtmlLib.Media.Artifacts;

namespace Pririno.MhtmlLib.Collections
{
    /// <summary>
  /// Summary description for ArtifactViewBase.
  /// </summary>
  internal abstract class ArtifactViewBase
  {
    public ArtifactViewBase(GraphCollection relations)
    {
      if (relations == null)
        throw new ArgumentNullException("relations");

      m_relations = relations;
    }

    public abstract object GetItemByKey(string key);

    public abstract void Add(object key, object value);

    public abstract object GetItemByIndex(int index);

    public abstract void Clear();

    public abstract int Count{get;}

    protected GraphCollection Graph{
      get{
        return m_relations;
      }
    }

    GraphCollection m_relations;
  }
}
