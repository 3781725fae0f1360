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
            // The start document was initialized before the systems were built, so its room is
            // drawn here, as ActionNewProject draws a new one, before the graphics system and the
            // 3D view learn of it; the systems' start left it marked changed, and a new project
            // starts unmodified.
            document.RefreshGeometry();
            ((GraphicsComm)app["GraphicsEngine"]).FireSimpleEvent("GraphicsDocumentReady", document.GUID);
            package.IsModified = false;
            app.ShutdownStartup(context);
        }
    }
}
