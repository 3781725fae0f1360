using System;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.InteropServices;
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
        [DllImport("libX11")] static extern IntPtr XOpenDisplay(IntPtr name);
        [DllImport("libX11")] static extern int XCloseDisplay(IntPtr display);
        [DllImport("libX11")] static extern int XQueryTree(IntPtr display, IntPtr window, out IntPtr root, out IntPtr parent, out IntPtr children, out int count);

        /// <summary>The place of the form's window among the screen's windows, the bottom one first.</summary>
        static int Stacking(IntPtr display, Form form)
        {
            XQueryTree(display, form.Handle, out IntPtr root, out IntPtr window, out IntPtr children, out int count);
            XQueryTree(display, root, out root, out _, out children, out count);
            for (int i = 0; i < count; i++)
                if (Marshal.ReadIntPtr(children, i * IntPtr.Size) == window) return i;
            return -1;
        }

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
            ApplicationViewSpec main = new ApplicationViewSpec { Name = "Main" };
            dialogs.Root.Add(main);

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
            IViewSpec panel = info.GetCommChildren<ObjectItemViewSpec>(true).First();
            Assert.IsInstanceOfType(panel.ControlProxy, typeof(Gui.WinProxy.ObjectItemInfoPanelWinProxy));
            Assert.IsInstanceOfType(((Control)panel.ControlProxy.RawControl).Parent, typeof(TabControl), "the panel's tab page is on a tab control");
            // The main window shows after the dialog; once the start has made it opaque, the
            // dialog comes in front of it.
            main.BuildSpec(context, true);
            main.InitializeSpec(context, true);
            main.UpdateSpec(context, true);
            main.Rebuild(context, true);
            main.InitializeControl(context, true);
            main.Activate(context, true);
            Form mainForm = (Form)main.ControlProxy.RawControl;
            mainForm.Opacity = 1;
            // The program waits for input.
            Application.RaiseIdle(EventArgs.Empty);
            Application.DoEvents();
            IntPtr display = XOpenDisplay(IntPtr.Zero);
            Assert.IsTrue(Stacking(display, form) > Stacking(display, mainForm), "the dialog is behind the main window");
            XCloseDisplay(display);
            form.Close();
        }
    }
}
