using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Setup;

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
            // The start document was initialized before the systems were built, so the graphics
            // system and the 3D view learn of it here.
            ((GraphicsComm)app["GraphicsEngine"]).FireSimpleEvent("GraphicsDocumentReady", document.GUID);
            app.ShutdownStartup(context);
        }
    }
}
