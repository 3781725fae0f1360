using System;
using System.Collections.Generic;
using System.Reflection;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.Comm.Develop.Test
{
    /// <summary>
    /// The debug plugin as the program loads it for the -plugin switch: its LocalCommHandler
    /// queues the debug system, which builds when the application brings up its systems and shows
    /// its object item info panel among the common dialogs.
    /// </summary>
    [TestClass]
    public class DebugPluginTest
    {
        [TestMethod]
        public void PluginSwitchLoadsDebugSystemAndShowsPanel()
        {
            GuiSpecManager manager = GuiSpecManager.Instance;
            MainApplicationComm app = (MainApplicationComm)ApplicationManager.Instance.CurrentApplication;
            ICommContext context = app.Session.CurrentContext;
            app.InitializeMessageLibrary(context);
            // The host's dialogs system, whose first child holds the common dialogs.
            GuiSpecSystem dialogs = new GuiSpecSystem { Name = "Dialogs" };
            app.AddSystem(dialogs);
            dialogs.InitializeSystem(context);
            PanelViewSpec common = new PanelViewSpec { Name = "CommonDialogs" };
            dialogs.Root.Add(common);
            // The host's preferences and main window spec, which the dialog's views read.
            if (!((IContainerComm)app).Contains("Preferences"))
                ((IContainerComm)app).Add("Preferences", new PreferencesComm { PreferencePath = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".xml") });
            dialogs.Root.Add(new ApplicationViewSpec { Name = "Main" });

            // As the -plugin switch does: the plugin assembly's "<name>.LocalCommHandler" is made.
            string plugin = Path.Combine(Path.GetDirectoryName(typeof(LocalCommHandler).Assembly.Location), "Welvoro.Comm.Develop.dll");
            Assembly assembly = Assembly.LoadFile(plugin);
            Assert.IsNotNull(Activator.CreateInstance(assembly.GetType(assembly.GetName().Name + ".LocalCommHandler")));
            app.InitializeSystems(context);

            Assert.IsTrue(((IContainerComm)app).Contains("MainDubugSystem"), "the debug system is added");
            List<Welvoro.Comm.Extensions.IMessageComm> messages = app.GetMessageLibrary().GetCommChildren<Welvoro.Comm.Extensions.IMessageComm>(true);
            Assert.AreEqual(0, messages.Count, string.Join("\n", messages.Select(m => m.Name + ": " + m.Description + " " + m.DebugInfo)));
            IViewSpec info = (IViewSpec)((IContainerComm)common)["ObjectInfoDialog"];
            Assert.IsNotNull(info, "the object item info dialog is added");
            Form form = (Form)info.ControlProxy.RawControl;
            Assert.IsTrue(form.Visible);
            IViewSpec panel = ((IContainerComm)info).GetCommChildren<ObjectItemViewSpec>(true).First();
            Assert.IsInstanceOfType(panel.ControlProxy, typeof(Gui.WinProxy.ObjectItemInfoPanelWinProxy));
            Assert.IsInstanceOfType(((Control)panel.ControlProxy.RawControl).Parent, typeof(TabControl), "the panel's tab page is on a tab control");
            form.Close();
        }
    }
}
