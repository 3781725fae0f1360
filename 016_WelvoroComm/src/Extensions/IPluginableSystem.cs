using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions {
  public interface IPluginableSystem : ISpecSystem {
    // ManualSetup is used to disable automacit refrshing of system.  Mostly used with the TS Web client
    // Setting up Web Client in TS Web client can be lengthy, so its best to kick it off 
    // from a webserver process specifically, otherwise it could get hung and fail
    // this is important on systems that don't need much refreshing because it 
    // stores the template as a file to help avoid lengthy loading times
    bool ManualSetup { get; set; }
    /// <summary>
    /// Brings the system to the given application state.
    /// </summary>
    void BringUpToAppState(ApplicationStateType appState, ICommContext context);
  }
}
