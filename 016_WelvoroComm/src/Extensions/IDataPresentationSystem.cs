
namespace Welvoro.Comm.Extensions
{
    /// <summary>
    /// The plugin system that presents data.
    /// </summary>
    public interface IDataPresentationSystem : IPluginableSystem
    {
    }
}
