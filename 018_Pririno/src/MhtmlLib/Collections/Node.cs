using System.Collections.Generic;

namespace Pririno.MhtmlLib.Collections
{
  /// <summary>
  /// A node of the artifact graph: a key, the data it holds and its outgoing edges.
  /// </summary>
  public class Node
  {
    public Node(string key, object data)
    {
      this.key = key;
      this.data = data;
    }

    private string key;
    public virtual string Key
    {
      get
      {
        return key;
      }
    }

    private object data;
    public virtual object Data
    {
      get
      {
        return data;
      }
    }

    private List<EdgeToNeighbor> neighbors = new List<EdgeToNeighbor>();
    /// <summary>
    /// Edges from this node to the nodes it links to, in the order they were added.
    /// </summary>
    public virtual List<EdgeToNeighbor> Neighbors
    {
      get
      {
        return neighbors;
      }
    }
  }
}
