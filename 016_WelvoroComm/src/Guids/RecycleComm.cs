/*
 * A GuidComm subclass that only has a parameterless constructor.
 */
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Guids
{
	public class RecycleComm : GuidComm
	{
		public RecycleComm() : base()
		{
		}
	}
}
