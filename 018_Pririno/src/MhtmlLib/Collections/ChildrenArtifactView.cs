/*
 * Presents the artifacts that one artifact links to directly, as found in the shared graph from
 * the base view. Adding records a link as a directed edge from the current artifact to the child,
 * and creates either node first if it is missing. Reads call Synch, which fills an ordered list
 * and a location-keyed lookup from the current node's outgoing edges.
 */
using System;
using System.Collections.Generic;
using Pririno.MhtmlLib.Media.Artifacts;

namespace Pririno.MhtmlLib.Collections
{
	/// <summary>
	/// View of the artifacts directly linked from a given artifact.
	/// </summary>
	internal class ChildrenArtifactView : ArtifactViewBase
	{
		public ChildrenArtifactView(GraphCollection relations, ArtifactBase curArtifact) 
            : base(relations)
		{
            if (curArtifact == null) throw new ArgumentNullException("curArtifact");

			m_current = curArtifact;
			// Fixed at construction and used as this artifact's graph key by every method.
			m_currentKey = m_current.Location.ToString();
		}

		private ArtifactBase m_current = null;
		private string m_currentKey = null;
		private int m_relationVersion = -1;

		private List<ArtifactBase> m_list = null;
		private Dictionary<string, ArtifactBase> m_hash = null;

		/// <summary>
		/// Removes only the current node's outgoing edges, not the child nodes, then drops both
		/// caches so the next read rebuilds them.
		/// </summary>
		public override void Clear()
		{
			if (Graph.Contains(m_currentKey))
			{
				Graph.Nodes[m_currentKey].Neighbors.Clear();
			}
		    
            m_list = null;
            m_hash = null;
		}

		public override void Add(object key, object value)
		{
			if (key == null) throw new ArgumentNullException("key");
			if (value == null) throw new ArgumentNullException("value");

			GraphCollection dag = Graph;
            // A node that is already present keeps its data. The graph key is key.ToString(),
            // while lookups by key use each child's Location string.
            if (!dag.Contains(key.ToString()))
            {
			    dag.Add(key, value);
            }
            if (!dag.Contains(m_currentKey))
            {
                dag.Add(m_currentKey, m_current);
            }

			dag.AddDirectedEdge(m_currentKey, key.ToString());
		}

		public override object GetItemByIndex(int index)
		{
            Synch();

            if (index < 0 || index >= Count) throw new ArgumentOutOfRangeException("index");

			return m_list[index];
		}

		public override object GetItemByKey(string key)
		{
            if (key == null) throw new ArgumentNullException("key");

            Synch();

            return (m_hash.ContainsKey(key)) ? m_hash[key] : null;
		}

        public override int Count
        {
            get 
            {
                Synch();
                return m_list.Count;
            }
        }

        /// <summary>
        /// Resynchronize
        /// </summary>
        /// <returns>True if data was rebuilt</returns>
        private bool Synch()
        {
            GraphCollection dag = Graph;

            if (m_relationVersion != dag.Version)
            {
                m_list = null;
                m_hash = null;
            }

            // The list follows edge order, so index 0 is the first child linked. If the current
            // node is not yet in the graph, both caches stay empty and Count is 0.
            if (m_list == null)
            {
                m_list = new List<ArtifactBase>();
                m_hash = new Dictionary<string, ArtifactBase>();

                if (dag.Contains(m_currentKey))
                foreach (EdgeToNeighbor e in dag.Nodes[m_currentKey].Neighbors)
                {
                    Node n = e.Neighbor;

                    m_list.Add((ArtifactBase)n.Data);
                    m_hash.Add(((ArtifactBase)n.Data).Location.ToString(), (ArtifactBase)n.Data);
                }

                return true;
            }

            return false;
        }
	}
}
