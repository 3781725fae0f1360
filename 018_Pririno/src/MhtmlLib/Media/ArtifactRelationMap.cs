/*
 * Keeps artifacts as nodes of a GraphCollection, each keyed by the string form of its Location,
 * and offers a count, clearing and lookup by position.
 */
using Pririno.MhtmlLib.Media.Artifacts;
using Pririno.MhtmlLib.Collections;

namespace Pririno.MhtmlLib.Media
{
	/// <summary>
	/// Summary description for ArtifactRelationMap.
	/// </summary>
	public sealed class ArtifactRelationMap
	{
		private GraphCollection m_map = new GraphCollection();

		public void Add(ArtifactBase artifact)
		{
			// Location must be set before adding, since ToString is called on it.
			this.m_map.AddNode(new Pririno.MhtmlLib.Collections.Node(artifact.Location.ToString(), artifact));
		}

		public void Add(ArtifactBase artifact, ArtifactBase parent)
		{
		}

		public ArtifactCollection FindChildren(ArtifactBase artifact)
		{
			return null;
		}

		public ArtifactCollection GetAll()
		{
			return null;
		}

		public ArtifactBase GetItemByIndex(int index)
		{
			// The node's Data is cast back; every node added through Add holds an ArtifactBase.
			return (ArtifactBase)m_map.Nodes[index].Data;
		}

		public ArtifactCollection FindParents(ArtifactBase artifact)
		{
			return null;
		}

		public int GetCount()
		{
			return m_map.Count;
		}

		public void Clear()
		{
			m_map.Clear();
		}
	}
}
