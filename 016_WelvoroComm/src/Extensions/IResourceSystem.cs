using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Extensions
{
    /// <summary>
    /// The system that serves the application's resources.
    /// </summary>
    public interface IResourceSystem : ISpecSystem
    {
    }
}
