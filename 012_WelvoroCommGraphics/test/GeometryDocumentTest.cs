/*
 * Builds the graphics systems the application needs, adding them only once per process. Each test
 * gets a fresh RoomDocument whose root is a 20 x 4 x 20 box, and the tests check how geometry
 * reaches the document's WebGraphicsEngine. RefreshGeometry pushes added objects to the engine,
 * and their engine bounding boxes are read back. A NewProject event hands the engine to the
 * GraphicsComm so that selections and moves go through its GraphicsEngineLink. A
 * GraphicsDocumentReady event attaches the engine to the viewport, whose queued command batch is
 * then inspected. AddGraphicsSystems, NewDocument and SetBox are static so that the command tests
 * can build the same setup.
 */
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Graphics.ViewSpecs;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Singletons;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using Welvoro.Graphics.Web;

namespace Welvoro.Comm.Graphics.Test
{
    /// <summary>
    /// The jobs of a graphics document as the program joins them: the application holds the
    /// GraphicsComm "GraphicsEngine", the document creates its engine on InitializeDocument and
    /// its geometry reaches that engine on RefreshGeometry.
    /// </summary>
    [TestClass]
    public class GeometryDocumentTest
    {
        /// <summary>
        /// The smallest document the program's own documents stand for: its geometric root is a
        /// box holding the geometry added to it.
        /// </summary>
        internal class RoomDocument : GeometryDocumentComm
        {
            /// <summary>
            /// Null until NewDocument sets it; both roots below return it.
            /// </summary>
            public GeometryBrickComm Room;

            public override IDocumentComm GetRoot(ICommContext context) { return GetGeometricRoot(context); }

            public override IGeometryComm GetGeometricRoot(ICommContext context) { return Room; }

            /// <summary>
            /// Ignores addToRoot, autoFix and isCopy: every object goes into the document and
            /// becomes a child of Room, with Room's GUID as its parent.
            /// </summary>
            public override void AddGeometryObject(IGeometryComm geom, bool addToRoot, bool autoFix, bool isCopy, ICommContext context)
            {
                Add(geom);
                Room.AddChildGeometry(geom.GUID);
                geom.GeometryParent = Room.GUID;
            }
        }

        /// <summary>
        /// The document's container of geometry groups, looked up by its type name when a
        /// selection is made.
        /// </summary>
        internal class GeometryGroupContainer : GeometryContainer
        {
            /// <summary>
            /// Reports GeometryComm as the type of the groups this container holds.
            /// </summary>
            public override System.Type GetGroupType() { return typeof(GeometryComm); }
        }

        private ICommContext m_context;
        private RoomDocument m_doc;
        private GraphicsViewportViewSpec m_view;
        private GraphicsComm m_graphics;

        [TestInitialize]
        public void Setup()
        {
            new LocalCommHandler();
            // The current application is shared by all tests in the process, which is why
            // AddGraphicsSystems checks before adding.
            IApplicationComm app = ApplicationManager.Instance.CurrentApplication;
            m_context = app.Session.CurrentContext;
            app.InitializeMessageLibrary(m_context);
            AddGraphicsSystems(app, m_context);
            m_graphics = (GraphicsComm)app["GraphicsEngine"];
            m_view = (GraphicsViewportViewSpec)((GuiSpecSystem)app["Graphics"]).Root["Viewport"];
            PackageComm package = new PackageComm();
            app.AddPackage(package);
            // Each test gets a new package and document; those of earlier tests stay in the
            // application.
            m_doc = NewDocument(package, m_context);
        }

        /// <summary>The application's GraphicsComm "GraphicsEngine", its "Graphics" views with the
        /// viewport and its "Dialogs", added once as the program's start adds them.</summary>
        internal static void AddGraphicsSystems(IApplicationComm app, ICommContext context)
        {
            // Only GraphicsEngine is checked: when it exists, the views and dialogs are taken to
            // exist too, so a second call adds nothing.
            if (!app.Contains("GraphicsEngine"))
            {
                // The viewport reads its antialiasing and object-name preferences.
                if (!app.Contains("Preferences"))
                    app.Add(new PreferencesComm { Name = "Preferences", PreferencePath = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "WelvoroCommGraphicsTest-Preferences.xml") });
                GraphicsComm graphics = new GraphicsComm();
                app.AddSystem(graphics);
                graphics.InitializeSystem(context);
                GuiSpecSystem views = new GuiSpecSystem { ManualSetup = true, Name = "Graphics" };
                app.AddSystem(views);
                // Registered under the key Viewport, which the tests read back from Root.
                views.Root.Add("Viewport", new GraphicsViewportViewSpec());
                views.InitializeSystem(context);
                // The editors open on geometry, which follow the moves made in the view.
                GuiSpecSystem dialogs = new GuiSpecSystem { ManualSetup = true, Name = "Dialogs" };
                app.AddSystem(dialogs);
                dialogs.Root.Add("EditorDialogs", new NullProxyViewSpec());
                dialogs.Root.Add("DirectEditDialogs", new NullProxyViewSpec());
            }
        }

        /// <summary>A new room document of 20 x 4 x 20 in the package, made the current one and
        /// initialized.</summary>
        internal static RoomDocument NewDocument(PackageComm package, ICommContext context)
        {
            RoomDocument doc = new RoomDocument();
            package.AddDocument(doc);
            doc.Add(new GeometryGroupContainer { Name = "Geometry Group Container" });
            doc.Room = new GeometryBrickComm { Name = "Room" };
            doc.Add(doc.Room);
            // Translations are box centres, so Room spans X and Z from -10 to 10 and Y from 0 to 4
            // (a Y centre of 2 with height 4).
            SetBox(doc.Room, 20, 4, 20, 0, 2, 0);
            // The context is set first so that InitializeDocument runs with this document and
            // package current.
            context.CurrentDocument = doc;
            context.CurrentRootDocument = doc;
            context.CurrentPackage = package;
            doc.InitializeDocument(context);
            return doc;
        }

        /// <summary>
        /// Size is the full extent on each axis and the translation is the centre, as the bounds
        /// checks below show.
        /// </summary>
        internal static void SetBox(IGeometryComm geom, double sx, double sy, double sz, double x, double y, double z)
        {
            geom.Size.X.Value = sx; geom.Size.Y.Value = sy; geom.Size.Z.Value = sz;
            geom.Transform.Translation.X.Value = x; geom.Transform.Translation.Y.Value = y; geom.Transform.Translation.Z.Value = z;
        }

        /// <summary>
        /// The cast fails if the document made any other kind of engine.
        /// </summary>
        private WebGraphicsEngine Engine { get { return (WebGraphicsEngine)m_doc.GraphicsEngine; } }

        private void AssertBounds(string id, params double[] want)
        {
            // Fails with the id when the engine holds no object for it; lo and hi are the minimum
            // and maximum corners, compared as X, Y, Z of lo and then of hi.
            Assert.IsTrue(Engine.GetObjectBoundingBox(id, out Vec3<double> lo, out Vec3<double> hi), "no engine object " + id);
            double[] got = { lo.X, lo.Y, lo.Z, hi.X, hi.Y, hi.Z };
            for (int i = 0; i < 6; i++)
                Assert.AreEqual(want[i], got[i], 1e-6, id + " bound " + i);
        }

        [TestMethod]
        public void AddedGeometryReachesTheEngineWithItsSizeAndPlace()
        {
            GeometryBrickComm box = new GeometryBrickComm { Name = "Box" };
            SetBox(box, 2, 1, 3, 5, 0.5, -1);
            m_doc.AddGeometryObject(box, true, false, m_context);

            GeometryCylinderComm cyl = new GeometryCylinderComm { Name = "Cylinder" };
            cyl.CylinderRadius.Value = 0.5;
            cyl.CylinderHeight.Value = 2;
            cyl.Transform.Translation.X.Value = -5;
            cyl.Transform.Translation.Y.Value = 1;
            m_doc.AddGeometryObject(cyl, true, false, m_context);

            GeometryPolygonComm prism = new GeometryPolygonComm { Name = "Prism" };
            prism.ExtrusionLength.Value = 3;
            foreach (PairComm v in new[] { new PairComm(0, 0), new PairComm(2, 0), new PairComm(2, 1), new PairComm(0, 1) })
                prism.Vertices.Add(v);
            prism.UpdateVertices(m_context);
            m_doc.AddGeometryObject(prism, true, false, m_context);

            Assert.IsTrue(m_doc.RefreshGeometry(m_context));

            // A box of size 2 x 1 x 3 centred at (5, 0.5, -1): 5 ± 1 gives 4..6, 0.5 ± 0.5 gives
            // 0..1, and -1 ± 1.5 gives -2.5..0.5.
            AssertBounds(box.GUID, 4, 0, -2.5, 6, 1, 0.5);
            // Radius 0.5 around (-5, 0) in X and Z, and height 2 along Y centred at 1, so Y runs
            // 0..2.
            AssertBounds(cyl.GUID, -5.5, 0, -0.5, -4.5, 2, 0.5);
            // The 2 x 1 outline extruded by 3 lands as 1 along X, 2 along Z from -2 to 0, and 3
            // along Y centred on 0.
            AssertBounds(prism.GUID, 0, -1.5, -2, 1, 1.5, 0);
        }

        [TestMethod]
        public void SelectingFromTheViewReachesTheDocumentAndTheEngine()
        {
            GeometryBrickComm box = new GeometryBrickComm { Name = "Box" };
            SetBox(box, 2, 1, 3, 5, 0.5, -1);
            m_doc.AddGeometryObject(box, true, false, m_context);
            // A new project hands the document's engine to the application's GraphicsComm.
            m_graphics.FireSimpleEvent("NewProject", "");
            // The handler is attached after NewProject, so it records only the selection made from
            // the view.
            List<string> selected = new List<string>();
            Engine.ObjectSelected += id => selected.Add(id);

            m_view.FireSelectGraphicsObject(box.GUID, true);

            Assert.IsTrue(m_doc.GetIsSelected(box, "Graphics", m_context));
            CollectionAssert.Contains(selected, box.GUID);
        }

        [TestMethod]
        public void MovingRotatingAndScalingThroughTheEngineChangeTheObject()
        {
            GeometryBrickComm box = new GeometryBrickComm { Name = "Box" };
            SetBox(box, 2, 1, 3, 5, 0.5, -1);
            m_doc.AddGeometryObject(box, true, false, m_context);
            m_graphics.FireSimpleEvent("NewProject", "");
            // The link for this document is found by its DocumentId among the GraphicsComm's
            // direct children.
            GraphicsEngineLink link = m_graphics.GetCommChildren<GraphicsEngineLink>(false).Find(l => l.DocumentId == m_doc.GUID);

            // A drag in the view moves the selection and the engine reports the moved ids.
            Assert.IsTrue(link.Select(box.GUID));
            Assert.IsTrue(link.TranslateSelected(new Vec3<double>(3, 0, 1)));
            link.InvalidateSelected();
            // (5, 0.5, -1) moved by (3, 0, 1) is (8, 0.5, 0); the 2 x 1 x 3 box then spans 7..9,
            // 0..1 and -1.5..1.5.
            Assert.AreEqual(8, box.Transform.Translation.X.Value, 1e-9);
            Assert.AreEqual(0, box.Transform.Translation.Z.Value, 1e-9);
            AssertBounds(box.GUID, 7, 0, -1.5, 9, 1, 1.5);

            Assert.IsTrue(link.SetRotation(box.GUID, new Vec3<double>(0, 90, 0)));
            // A 90° turn about Y swaps the X and Z extents: half-widths become 1.5 along X and 1
            // along Z around (8, 0).
            AssertBounds(box.GUID, 6.5, 0, -1, 9.5, 1, 1);
            Assert.IsTrue(link.Scale(box.GUID, new Vec3<double>(1, 2, 1)));
            // Scaling Y by 2 makes the height 2 about the centre 0.5, so Y runs -0.5..1.5.
            AssertBounds(box.GUID, 6.5, -0.5, -1, 9.5, 1.5, 1);
        }

        [TestMethod]
        public void StandardViewsAndFitReachTheViewWhichStarts()
        {
            if (System.Environment.OSVersion.Platform == System.PlatformID.Unix && string.IsNullOrEmpty(System.Environment.GetEnvironmentVariable("DISPLAY")))
                Assert.Inconclusive("Windows Forms under Mono needs an X display: run under xvfb-run.");
            // The viewport is rebuilt and initialized first, so its panel holds the
            // GraphicsViewport3D control read below.
            m_view.Rebuild(m_context, false);
            m_view.InitializeSpec(m_context, false);
            // The document's engine is announced to the application's GraphicsComm and the views.
            m_graphics.FireSimpleEvent("GraphicsDocumentReady", m_doc.GUID);
            Assert.AreSame(m_doc.GraphicsEngine, m_view.Engine);
            Control panel = (Control)m_view.ControlProxy.RawControl;
            WebViewGraphicsControl control = (WebViewGraphicsControl)panel.Controls["GraphicsViewport3D"];

            m_view.InitialView = StandardView.Front;
            m_view.FitView();
            // The private field local holds the queued commands; its text is the JSON sent by the
            // standard view and fit calls, both without animation.
            string batch = typeof(WebViewGraphicsControl).GetField("local", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(control).ToString();
            StringAssert.Contains(batch, "{\"o\":\"std\",\"v\":\"Front\",\"anim\":false}");
            StringAssert.Contains(batch, "{\"o\":\"fit\",\"anim\":false}");

            // The view starts (off Windows on the stand-in for WebView2) with no notice in its place.
            panel.CreateControl();
            // Once the panel's controls are created, the Label among the 3D control's children
            // must be hidden; its text becomes the failure message.
            Control notice = null;
            foreach (Control c in control.Controls)
                if (c is Label) notice = c;
            Assert.IsFalse(notice.Visible, notice.Text);
        }
    }
}
