/*
 * Pluginable system typed as IDataPresentationSystem, with no members of its own.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Extensions
{
    public class DataPresentationSystem : PluginableSystem, IDataPresentationSystem
    {

    }
}
