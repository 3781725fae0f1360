using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Commands;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Graphics.ViewSpecs;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Singletons;
using Welvoro.Graphics.Web;
// The document and its boxes are GeometryDocumentTest's.
using static Welvoro.Comm.Graphics.Test.GeometryDocumentTest;

namespace Welvoro.Comm.Graphics.Test
{
    /// <summary>
    /// The graphics commands and the viewport as the program joins them: the application's
    /// "Graphics" views are set up, built and given their defaults as at the start, a document
    /// announces its engine through the GraphicsComm "GraphicsEngine", and the 3D view's page
    /// reports the mouse.
    /// </summary>
    [TestClass]
    public class CommandsJobsTest
    {
        private static readonly BindingFlags Hidden = BindingFlags.NonPublic | BindingFlags.Instance;

        private IApplicationComm m_app;
        private ICommContext m_context;
        private GuiSpecSystem m_views;
        private GraphicsViewportViewSpec m_view;
        private GraphicsComm m_graphics;
        private PackageComm m_package;

        [TestInitialize]
        public void Setup()
        {
            if (System.Environment.OSVersion.Platform == System.PlatformID.Unix && string.IsNullOrEmpty(System.Environment.GetEnvironmentVariable("DISPLAY")))
                Assert.Inconclusive("Windows Forms under Mono needs an X display: run under xvfb-run.");
            new LocalCommHandler();
            m_app = ApplicationManager.Instance.CurrentApplication;
            m_context = m_app.Session.CurrentContext;
            m_app.InitializeMessageLibrary(m_context);
            AddGraphicsSystems(m_app, m_context);
            // A paste places its copies by the program's "Object Insert Position" preference,
            // which the program's start adds with the value Center.
            IPreferencesComm prefs = (IPreferencesComm)m_app["Preferences"];
            if (prefs.GetPreferenceAsString("General", "Object Insert Position", m_context) == "")
                prefs.AddPreferenceObject("General", new StringComm { Name = "Object Insert Position", Value = "Center" }, false, m_context);
            m_graphics = (GraphicsComm)m_app["GraphicsEngine"];
            m_views = (GuiSpecSystem)m_app["Graphics"];
            m_view = (GraphicsViewportViewSpec)m_views.Root["Viewport"];
            m_package = new PackageComm();
            m_app.AddPackage(m_package);
            // The views start as the program starts its own.
            m_views.Setup(m_context);
            m_views.Build(m_context);
            m_views.FinalInitialize(m_context);
            m_views.ApplyDefaults(m_context);
        }

        private RoomDocument NewDocument()
        {
            return GeometryDocumentTest.NewDocument(m_package, m_context);
        }

        /// <summary>The 3D view in the viewport's panel.</summary>
        private WebViewGraphicsControl ViewControl()
        {
            Control panel = (Control)m_view.ControlProxy.RawControl;
            return (WebViewGraphicsControl)panel.Controls["GraphicsViewport3D"];
        }

        /// <summary>The mouse position the viewport keeps from the mouse moves in its view.</summary>
        private int ViewMouseX()
        {
            return (int)typeof(GraphicsViewportViewSpec).GetField("m_mousePosX", Hidden).GetValue(m_view);
        }

        /// <summary>The view's page reports the mouse moved to (x, y).</summary>
        private static void MouseMove(WebViewGraphicsControl control, double x, double y)
        {
            typeof(WebViewGraphicsControl).GetMethod("OnPageMouse", Hidden).Invoke(control, new object[] { new Dictionary<string, object> { ["e"] = "move", ["x"] = x, ["y"] = y } });
        }

        /// <summary>The page's top view camera, which puts the room point (6, 0, 6) under the view's bottom right pixel, and the mouse there.</summary>
        private static void MouseOver6And6(WebViewGraphicsControl control)
        {
            // The view's page starts with the view's window and reports its own camera first.
            System.IntPtr window = control.Handle;
            // column-major world to clip space: x = (X - 6) / 6 + 1, y = -(Z - 6) / 5 - 1, depth = (50 - Y) / 60
            double[] topView = { 1 / 6.0, 0, 0, 0, 0, 0, -1 / 60.0, 0, 0, -0.2, 0, 0, 0, 0.2, 50 / 60.0, 1 };
            double[] identity = { 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1 };
            double width = System.Math.Max(1, control.ClientSize.Width), height = System.Math.Max(1, control.ClientSize.Height);
            var camera = typeof(WebViewGraphicsControl).Assembly.GetType("Welvoro.Graphics.Web.ViewCamera");
            typeof(WebViewGraphicsControl).GetField("cam", Hidden).SetValue(control, System.Activator.CreateInstance(camera, topView, identity, width, height, true));
            MouseMove(control, width, height);
        }

        /// <summary>A pasted box is added to the document once, centred on the point under the mouse (it was added a second time, which left a 'Cannot Add' error).</summary>
        [TestMethod]
        public void PasteAddsTheCopyOnceUnderTheMouse()
        {
            RoomDocument doc = NewDocument();
            GeometryBrickComm box = new GeometryBrickComm { Name = "Box" };
            SetBox(box, 2, 1, 2, 2, 0.5, 2);
            doc.AddGeometryObject(box, true, false, m_context);
            Assert.IsTrue(doc.RefreshGeometry(m_context));
            m_graphics.FireSimpleEvent("GraphicsDocumentReady", doc.GUID);
            // The mouse rests over a second box in the view.
            GeometryBrickComm under = new GeometryBrickComm { Name = "Under" };
            SetBox(under, 2, 1, 2, 6, 0.5, 6);
            doc.AddGeometryObject(under, true, false, m_context);
            Assert.IsTrue(doc.RefreshGeometry(m_context));
            MouseOver6And6(ViewControl());
            int messages = m_app.GetMessageLibrary().GetCommChildren<ICommBase>(true).Count;

            // The paste asks the view for the point under the mouse and pastes when it answers.
            PasteObjectsCommand paste = new PasteObjectsCommand { Name = "PasteObjects", DataPath = box.GUID };
            m_views.Root.Add(paste);
            paste.Run(m_view, new CommandEventArgs("PasteObjects", "", m_context, new Dictionary<string, object>()));

            List<GeometryBrickComm> boxes = doc.GetCommChildren<GeometryBrickComm>(false).FindAll(b => b != doc.Room && b != under);
            Assert.AreEqual(2, boxes.Count, "the box and its copy");
            GeometryBrickComm copy = boxes.Find(b => b != box);
            Assert.AreEqual(6, copy.Transform.Translation.X.Value, 1e-6);
            Assert.AreEqual(6, copy.Transform.Translation.Z.Value, 1e-6);
            Assert.AreEqual(messages, m_app.GetMessageLibrary().GetCommChildren<ICommBase>(true).Count, "no error message");
        }

        /// <summary>When a second document's engine comes to the view, the mouse in the new view reaches the viewport and the old view, taken out, no longer does (its handlers stayed on it).</summary>
        [TestMethod]
        public void ANewDocumentsEngineTakesTheViewEventsOffTheOldView()
        {
            RoomDocument first = NewDocument();
            m_graphics.FireSimpleEvent("GraphicsDocumentReady", first.GUID);
            WebViewGraphicsControl oldView = ViewControl();
            MouseMove(oldView, 10, 12);
            Assert.AreEqual(10, ViewMouseX(), "the first view");

            RoomDocument second = NewDocument();
            m_graphics.FireSimpleEvent("GraphicsDocumentReady", second.GUID);
            WebViewGraphicsControl newView = ViewControl();
            Assert.AreNotSame(oldView, newView);
            MouseMove(newView, 20, 22);
            Assert.AreEqual(20, ViewMouseX(), "the new view");
            MouseMove(oldView, 30, 32);
            Assert.AreEqual(20, ViewMouseX(), "the old view still moves the viewport's mouse");
        }
    }
}
