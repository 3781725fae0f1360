/*
 * Empty class with only a parameterless constructor, holding no state.
 */
namespace Welvoro.Comm.Utils
{
    public class DataChannel
    {
        public DataChannel() { }
    }
}
