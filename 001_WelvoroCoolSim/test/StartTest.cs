using System.Linq;
using System.Runtime.Serialization;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Singletons;
using Welvoro.CoolSim.Actions;
using Welvoro.CoolSim.Singletons;
using Welvoro.CoolSim.Specs;

namespace Welvoro.CoolSim.Test
{
    [TestClass]
    public class StartTest
    {
        /// <summary>
        /// The start from the point after the sign-in check: the application, package and
        /// document as MainApp makes them, then MainApp.StartApp.
        /// </summary>
        [TestMethod]
        public void StartAppBuildsTheMainWindowAndItsPanels()
        {
            new LocalCommHandler();
            new Legacy.ConverterUtils();
            CoolSimApplication app = new CoolSimApplication();
            app.Name = CoolSimConstants.Instance.ApplicationName.Value;
            app.CommandLineArguments = new[] { "-nosplash" }.ToList();
            ICommContext context = app.Session.CurrentContext;
            ApplicationManager.Instance.AddApplication(app, null);
            ApplicationManager.Instance.CurrentApplication = app;
            UnitsManager.Instance.ReloadUnitsFromResource();
            app.PreInitializeApplication(context);
            app.InitializeApplication(context);
            CoolSimPackage package = new CoolSimPackage();
            app.AddPackage(package);
            CoolSimDoc document = new CoolSimDoc();
            package.AddDocument(document);
            context.CurrentDocument = document;
            context.CurrentRootDocument = document;
            context.CurrentPackage = package;
            document.InitializeDocument(context);

            MainApp main = (MainApp)FormatterServices.GetUninitializedObject(typeof(MainApp));
            main.StartApp(new string[0], context, package, document, app);

            Assert.IsInstanceOfType(app.AppSpec, typeof(CoolSimAppViewSpec));
            Assert.IsNotNull(((IViewSpec)app.AppSpec).ControlProxy.RawControl);
            // The Design tab's window manager with the toolbar buttons the menus press.
            Assert.IsNotNull(ActionPressToolbarButton.FindDesignWinMan(app));
            foreach (string button in new[] { "Libraries", "PowerView", "Smart Measure", "PreSimulationReport", "Run Job", "View Report" })
                Assert.IsTrue(ActionPressToolbarButton.CanPress(app, button), button);
            // The Browser, Tasks and Messages panels the layout links to.
            Assert.AreEqual(1, ((IContainerComm)app["Browser"]).GetCommChildren<MultiColumnTreeViewSpec>(true).Count);
            Assert.AreEqual(1, ((IContainerComm)app["Tasks"]).GetCommChildren<CoolSimCurrentTasksViewSpec>(true).Count);
            Assert.AreEqual(1, ((IContainerComm)app["MessageView"]).GetCommChildren<MessageTableViewSpec>(true).Count);
        }
    }
}
