/*
 * Keeps Node objects in a Hashtable keyed by each node's Key, and enumerates them as Node values
 * rather than dictionary entries. Iteration and index order follow the Hashtable's internal order,
 * not the order of insertion.
 */
using System;
using System.Collections;

namespace Pririno.MhtmlLib.Collections
{
  public class NodeList : System.Collections.IEnumerable
  {
    /// <summary>
    /// Hashtable.Add throws ArgumentException when a node with the same Key is already present, so
    /// duplicates are rejected rather than replaced.
    /// </summary>
    public virtual void Add(Node n){
      data.Add(n.Key, n);
    }

    public virtual void Remove(Node n){
      data.Remove(n.Key);
    }

    public virtual bool ContainsKey(string key){
      return data.ContainsKey(key);
    }

    public virtual Node this[string key]{
      get{
        // Returns null when the key is absent, because the Hashtable indexer returns null for
        // missing keys.
        return (Node)data[key];
      }
    }

    public virtual Node this[int index]{
      get{      
        // Walks the keys and counts i down to zero, so index 2 selects the third key visited. An
        // index outside 0..Count-1 leaves cursorKey null, and the Hashtable indexer then throws
        // ArgumentNullException.
        string cursorKey = null;
        int i = index;

        // find the offset'th item
        foreach(string k in data.Keys)
          if (i-- == 0){
            cursorKey = k;
            break;
          }

        // return the value at that offset
        return (Node)data[cursorKey];
      }
    }

    public virtual void Clear(){
      data.Clear();
    }

    public virtual int Count{
      get{
        return data.Count;
      }
    }

    public IEnumerator GetEnumerator(){
      return new NodeListEnumerator(data.GetEnumerator());
    }

    private Hashtable data = new Hashtable();

    #region NodeListEnumerator
    public class NodeListEnumerator : System.Collections.IEnumerator, IDisposable
    {
      private IDictionaryEnumerator list;

      public NodeListEnumerator(IDictionaryEnumerator coll){
        list = coll;
      }

      public void Reset() {
        list.Reset();
      }

      public bool MoveNext() {
        return list.MoveNext();
      }

      public Node Current {
        get {
          return (Node)((DictionaryEntry)list.Current).Value;
        }
      }

      object System.Collections.IEnumerator.Current {
        get {
          return Current;
        }
      }

      public void Dispose(){
        list = null;
      }
    }
    #endregion
  }
}
