/*
 * Declares an empty class with only a parameterless constructor and no state.
 */
namespace Welvoro.Comm.Utils
{
	public class TaskHandler
	{
		public TaskHandler()
		{
		}
	}
}
