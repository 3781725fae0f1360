/*
 * Holds one directed edge's target node and an integer cost, which defaults to 0 when only the
 * node is given; both are read-only after construction.
 */
namespace Pririno.MhtmlLib.Collections
{
	public class EdgeToNeighbor 
	{	
		private EdgeToNeighbor()
		{

		}
	
		public EdgeToNeighbor(Node neighbor) : this(neighbor, 0)
		{
			
		}

		public EdgeToNeighbor(Node neighbor, int cost)
		{
			this.cost = cost;

			this.neighbor = neighbor;
		}
		private int cost;
		public virtual int Cost
		{
			get 
			{
				return cost;
			}
		}
		private Node neighbor;
		public virtual Node Neighbor
		{
			get 
			{
				return neighbor;
			}
		}
	}
}
