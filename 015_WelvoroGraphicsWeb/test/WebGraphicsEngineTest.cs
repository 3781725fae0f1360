/*
 * Tests WebGraphicsEngine from outside by creating objects from shape descriptions and reading
 * them back through bounding boxes, picking rays, transforms and selection events. One test also
 * checks the view requests that a WebViewGraphicsControl queues. Each test builds its own engine,
 * so no state passes between them.
 */
using System.Collections.Generic;
using System.Reflection;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.Graphics.Web.Test
{
    [TestClass]
    public class WebGraphicsEngineTest
    {
        /// <summary>
        /// Fails unless the object exists, then compares the low corner (x0, y0, z0) and the high
        /// corner (x1, y1, z1) within 1e-6, naming the failing bound by its index, 0 to 5.
        /// </summary>
        private static void AssertBox(WebGraphicsEngine engine, string id, double x0, double y0, double z0, double x1, double y1, double z1)
        {
            Assert.IsTrue(engine.GetObjectBoundingBox(id, out Vec3<double> lo, out Vec3<double> hi), id);
            double[] want = { x0, y0, z0, x1, y1, z1 }, got = { lo.X, lo.Y, lo.Z, hi.X, hi.Y, hi.Z };
            for (int i = 0; i < 6; i++)
                Assert.AreEqual(want[i], got[i], 1e-6, id + " bound " + i);
        }

        [TestMethod]
        public void AddedGeometryHasItsSizeAndPlace()
        {
            var engine = new WebGraphicsEngine();
            var box = new BoxObject(2, 1, 3);
            box.Translation.Set(5, 0.5, -1);
            Assert.IsTrue(engine.CreateObject("box", box));

            var cyl = new CylinderObject(2, 0.5) { Axis = Axis.X };
            Assert.IsTrue(engine.CreateObject("cyl", cyl));

            var prism = new PolygonObject { Length = 3 };
            prism.AddVertex(new Vec2<float>(0, 0));
            prism.AddVertex(new Vec2<float>(2, 0));
            prism.AddVertex(new Vec2<float>(2, 1));
            prism.AddVertex(new Vec2<float>(0, 1));
            prism.Translation.Set(10, 0, 0);
            Assert.IsTrue(engine.CreateObject("prism", prism));

            // The box is centred on its translation: X spans 5 ± 1, Y 0.5 ± 0.5 and Z -1 ± 1.5.
            AssertBox(engine, "box", 4, 0, -2.5, 6, 1, 0.5);
            // With Axis.X, the bounds expect the 2 along X (-1 to 1) and 0.5 as the radius across
            // Y and Z, centred on the origin.
            AssertBox(engine, "cyl", -1, -0.5, -0.5, 1, 0.5, 0.5);
            // Extruded along Y; the vertex's Y runs along X and its X along -Z.
            AssertBox(engine, "prism", 10, -1.5, -2, 11, 1.5, 0);
        }

        [TestMethod]
        public void PickingSelectsTheObjectUnderThePoint()
        {
            var engine = new WebGraphicsEngine();
            engine.CreateObject("near", new BoxObject(2, 2, 2));
            var far = new BoxObject(2, 2, 2);
            far.Translation.Set(5, 0, 0);
            engine.CreateObject("far", far);
            var selected = new List<string>();
            engine.ObjectSelected += id => selected.Add(id);

            // Camera 10 units up +Z looking down -Z, 90 degree perspective on a 100 x 100 page.
            var cam = ViewCamera.FromMessage(new Dictionary<string, object>
            {
                ["v"] = Nums(1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, -10, 1),
                ["p"] = Nums(1, 0, 0, 0, 0, 1, 0, 0, 0, 0, -101.0 / 99, -1, 0, 0, -200.0 / 99, 0),
                ["w"] = 100.0, ["h"] = 100.0
            });
            // Pixel (50, 50) is the page centre, so the ray runs straight down the Z axis.
            Assert.IsTrue(cam.Ray(50, 50, out V3 origin, out V3 dir));
            List<KeyValuePair<string, Vec3<double>>> hits = engine.Pick(origin, dir);

            // The ray at x = 0 lies inside near's X range of -1 to 1 and outside far's 4 to 6.
            Assert.AreEqual("near", hits[0].Key);
            // The hit lies on near's top face: half its height of 2 above its centre at the
            // origin.
            Assert.AreEqual(1, hits[0].Value.Z, 1e-6);
            Assert.IsTrue(engine.Select(hits[0].Key));
            CollectionAssert.AreEqual(new[] { "near" }, selected);
        }

        [TestMethod]
        public void MovingRotatingAndScalingChangeTheBounds()
        {
            var engine = new WebGraphicsEngine();
            engine.CreateObject("a", new BoxObject(2, 1, 1));

            engine.Translate("a", new Vec3<double>(1, 2, 3));
            AssertBox(engine, "a", 0, 1.5, 2.5, 2, 2.5, 3.5);

            engine.SetRotation("a", new Vec3<double>(0, 0, 90));
            // A 2 x 1 x 1 box turned 90 degrees about Z swaps its X and Y half-extents to 0.5 and
            // 1 around the same centre (1, 2, 3).
            AssertBox(engine, "a", 0.5, 1, 2.5, 1.5, 3, 3.5);

            engine.Scale("a", new Vec3<double>(2, 1, 1));
            // Scale acts in the object's own frame before the rotation, so the doubled X length of
            // 4 shows along world Y (0 to 4), while X stays 0.5 to 1.5.
            AssertBox(engine, "a", 0.5, 0, 2.5, 1.5, 4, 3.5);

            // The read-back keeps the parts apart: the 90 degrees comes back as π/2 about +Z.
            Assert.IsTrue(engine.GetObjectTransform("a", out Vec3<double> t, out Vec3<double> s, out Vec3<double> axis, out double angle));
            Assert.AreEqual(3, t.Z, 1e-9);
            Assert.AreEqual(2, s.X, 1e-9);
            Assert.AreEqual(System.Math.PI / 2, angle, 1e-9);
            Assert.AreEqual(1, axis.Z, 1e-9);
        }

        [TestMethod]
        public void StandardViewsAndFitAreSentToThePage()
        {
            // On Unix without DISPLAY, creating the control cannot work, so the test ends as
            // inconclusive instead of failing.
            if (System.Environment.OSVersion.Platform == System.PlatformID.Unix && string.IsNullOrEmpty(System.Environment.GetEnvironmentVariable("DISPLAY")))
                Assert.Inconclusive("Windows Forms under Mono needs an X display: run under xvfb-run.");
            using (var view = new WebViewGraphicsControl())
            {
                view.SetEngine(new WebGraphicsEngine());
                view.SetView(StandardView.Front);
                view.FitView();
                // Until the page is ready the requests wait in the control's batch.
                string batch = typeof(WebViewGraphicsControl).GetField("local", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(view).ToString();
                // The checks match exact JSON fragments, so any change to key order or spacing in
                // the queued requests breaks them.
                StringAssert.Contains(batch, "{\"o\":\"std\",\"v\":\"Front\",\"anim\":false}");
                StringAssert.Contains(batch, "{\"o\":\"fit\",\"anim\":false}");
            }
        }

        /// <summary>
        /// Message values are typed as object, so each number is boxed into a List&lt;object&gt;.
        /// </summary>
        private static List<object> Nums(params double[] v)
        {
            var l = new List<object>();
            foreach (double d in v)
                l.Add(d);
            return l;
        }
    }
}
