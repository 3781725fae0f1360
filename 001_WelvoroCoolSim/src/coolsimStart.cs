using Welvoro.Comm.Context;

namespace Welvoro.CoolSim
{
    public partial class MainApp
    {
        /// <summary>
        /// Builds, initializes and opens the application's systems for the signed-in user, so
        /// that App.AppSpec holds the main window Main runs.
        /// </summary>
        private void StartApp(string[] args, ICommContext context, CoolSimPackage package, CoolSimDoc document, CoolSimApplication app)
        {
            app.PrepareToBuildSystems(context);
            app.BuildSystems(context);
            app.InitializeSystems(context);
            app.ShutdownStartup(context);
        }
    }
}
