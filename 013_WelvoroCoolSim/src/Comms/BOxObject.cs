/*
 * An empty internal class with only a parameterless constructor.
 */
namespace Welvoro.CoolSim.Comms
    {
    internal class BOxObject
        {
        public BOxObject()
            {
            }
        }
    }
