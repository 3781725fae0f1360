namespace Pririno.MhtmlLib.Collections
{
  /// <summary>
  /// Directed graph of nodes keyed by string. Version moves on every change, so views built over
  /// the graph know when to rebuild.
  /// </summary>
  public class GraphCollection
  {
    public virtual void AddNode(Node n)
    {
      nodes.Add(n);
      version++;
    }

    public virtual void Add(object key, object data)
    {
      AddNode(new Node(key.ToString(), data));
    }

    public virtual bool Contains(string key)
    {
      return nodes.ContainsKey(key);
    }

    public virtual void AddDirectedEdge(string fromKey, string toKey)
    {
      nodes[fromKey].Neighbors.Add(new EdgeToNeighbor(nodes[toKey]));
      version++;
    }

    public virtual void Clear()
    {
      nodes.Clear();
      version++;
    }

    public virtual NodeList Nodes
    {
      get
      {
        return nodes;
      }
    }

    public virtual int Count
    {
      get
      {
        return nodes.Count;
      }
    }

    public virtual int Version
    {
      get
      {
        return version;
      }
    }

    private NodeList nodes = new NodeList();
    private int version = 0;
  }
}
