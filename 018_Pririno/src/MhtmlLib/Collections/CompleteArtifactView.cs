using System;
using System.Collections.Generic;

using Pririno.MhtmlLib.Media;
using Pririno.MhtmlLib.Media.Artifacts;

namespace Pririno.MhtmlLib.Collections
{
  /// <summary>
  /// Summary description for CompleteArtifactView.
  /// </summary>
  internal class CompleteArtifactView : ArtifactViewBase
  {
    public CompleteArtifactView(GraphCollection relations) : base(relations)
    {
    }

    public override void Clear()
    {
      Graph.Clear();
      // Nulling the caches forces the next Synch to rebuild from the cleared graph.
      m_list = null;
      m_hash = null;
    }

    private bool Synch()
    {
      GraphCollection g = Graph;

      // see if we need to build the structures
      if (m_relationVersion != g.Version){
        // reset the structures and mark for rebuild
        m_list = null;
        // m_relationVersion is never assigned after this, so it stays -1; unless the graph version
        // is also -1, every call rebuilds.
        m_hash = null;
      }

      // if the data structures need to be built from the graph
      if (m_list == null){
        // create the lists
        m_list = new List<ArtifactBase>();
        m_hash = new Dictionary<string, ArtifactBase>();

        foreach(Node n in g.Nodes){
          // Every node's Data must be an ArtifactBase, or the cast throws during the rebuild.
          m_list.Add((ArtifactBase)n.Data);
          // Two nodes with the same Location string make Dictionary.Add throw, and the whole
          // rebuild fails.
          m_hash.Add((((ArtifactBase)n.Data).Location).ToString(), (ArtifactBase)n.Data);
        }                

        return true;
      }
      else
        return false;
    }

    /// <summary>
    /// Add an item to the Graph.
    /// </summary>
    /// <param name="key">Key for the artifact in the graph.  Can not be null.</param>
    /// <param name="value">The artifact to add to the graph.  Can not be null</param>
    /// <exception cref="ArgumentNullException">Thrown if the key or artifact are null</exception>
    public override void Add(object key, object value)
    {
      if (key == null)
        throw new ArgumentNullException("key");

      if (value == null)
        throw new ArgumentNullException("value");

      // Scan for duplicates
      GraphCollection g = Graph;
      // A duplicate key is silently ignored, so the first artifact added under a key is kept.
      if (g.Contains(key.ToString()))
        return;
      else  // no duplicate found. Add to the graph
        g.Add(key, value);
    }

    /// <summary>
    /// Get the artifact from a view collection.
    /// </summary>
    /// <param name="index"></param>
    /// <returns></returns>
    /// <exception cref="ArgumentOutOfRangeException">Thrown if the index is out of range</exception>
    public override object GetItemByIndex(int index)
    {
      // Synch the data structures (auto-rebuild if graph has changed)
      this.Synch();

      // make sure the index is ok
      if (index < 0 || index >= this.Count)
        throw new ArgumentOutOfRangeException("index");

      // return the appropriate artifact
      return m_list[index];
    }

    /// <summary>
    /// Reading Count can trigger a full rebuild, so it is not a cheap call.
    /// </summary>
    public override int Count{
      get{
        // Synch the data structures (auto-rebuild if graph has changed)
        this.Synch();

        // return the count
        return m_list.Count;
      }
    }

    /// <summary>
    /// An unknown key returns null rather than throwing.
    /// </summary>
    public override object GetItemByKey(string key){
      if(key == null)
        throw new ArgumentNullException("key");

      // Synch the data structures (auto-rebuild if graph has changed)
      this.Synch();

      // Does item exist in collection?
      if(m_hash.ContainsKey(key))
        return m_hash[key];
      else
        return null;
    }

    private int m_relationVersion = -1;
    private List<ArtifactBase> m_list = null;
    private Dictionary<string, ArtifactBase> m_hash = null;
  }
}
