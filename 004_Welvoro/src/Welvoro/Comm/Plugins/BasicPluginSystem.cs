/*
 * A plugin system that adds nothing but setting its Name.
 */
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Plugins
{
    public class BasicPluginSystem : PluginableSystem
    {
        public BasicPluginSystem() : base()
        {
            Name = "SimpleSystem";
        }
    }
}
