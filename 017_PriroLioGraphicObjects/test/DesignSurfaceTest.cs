/*
 * Tests DesignSurface by driving it with simulated mouse presses, drags and releases, then
 * checking which shape becomes SelectedObject and where each shape ends up. It also saves a mixed
 * design to a temporary file, loads it back and checks the result. Each test builds its own
 * surface and fills DrawingObjects directly, so no state is shared between tests. Some tests hook
 * the surface's MouseDown or MouseMove events to read the selection or position as those handlers
 * see it, which pins down whether the surface's own work comes before or after them.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Microsoft.VisualStudio.TestTools.UnitTesting;

namespace PriroLio.GraphicObjects.Test
{
    [TestClass]
    public class DesignSurfaceTest
    {
        // Lets a test press, move and release the mouse as the window would.
        private class Surface : DesignSurface
        {
            /// <summary>
            /// Coordinates are window pixels. The first test relies on the surface dividing them by
            /// Zoom to get document units. Press and Release pass a click count of 1, and Drag
            /// passes 0.
            /// </summary>
            public void Press(int x, int y) { OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0)); }
            public void Drag(int x, int y) { OnMouseMove(new MouseEventArgs(MouseButtons.Left, 0, x, y, 0)); }
            public void Release(int x, int y) { OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0)); }
        }

        /// <summary>
        /// Type is the only thing that tells a room from a rack here. The first test expects a
        /// shape added later to DrawingObjects to win over an earlier one under the same point.
        /// </summary>
        private static RectangleGraphic Add(DesignSurface s, string type, double x, double y, double w, double h)
        {
            RectangleGraphic r = new RectangleGraphic(x, y, w, h);
            r.Type = type;
            s.DrawingObjects.Add(r);
            return r;
        }

        [TestMethod]
        public void ClickSelectsTopmostShapeUnderPointerBeforeMouseDownHandlers()
        {
            Surface s = new Surface();
            // At zoom 2 the press at (220, 220) lands on document point (110, 110). That point is
            // inside both the room and the rack (100..140 by 100..120), and the rack, added last,
            // must be picked.
            s.Zoom = 2;
            Add(s, "ROOM", 0, 0, 500, 500);
            RectangleGraphic rack = Add(s, "RACK", 100, 100, 40, 20);
            GraphicObject seen = null;
            // The handler copies the selection as the MouseDown event fires, so the second
            // assertion proves the pick is made before subscribers run.
            s.MouseDown += (o, e) => seen = s.SelectedObject;

            s.Press(220, 220);   // document point (110, 110) at zoom 2

            Assert.AreSame(rack, s.SelectedObject);
            Assert.AreSame(rack, seen);

            // The press maps to (550, 550), which is beyond the 500 by 500 room, so the selection
            // must clear to null.
            s.Press(1100, 1100); // outside every shape
            Assert.IsNull(s.SelectedObject);
        }

        [TestMethod]
        public void DragMovesSelectedShapeButNotTheRoom()
        {
            Surface s = new Surface();
            RectangleGraphic room = Add(s, "ROOM", 0, 0, 500, 500);
            RectangleGraphic rack = Add(s, "RACK", 100, 100, 40, 20);
            double seenX = 0;
            s.MouseMove += (o, e) => seenX = s.SelectedObject.X;

            s.Press(110, 110);
            // The pointer moves by (40, 20) from the press, so the rack goes from (100, 100) to
            // (140, 120). seenX shows that the move is already applied when MouseMove subscribers
            // run.
            s.Drag(150, 130);
            s.Release(150, 130);

            Assert.AreEqual(140, rack.X, 1e-6);
            Assert.AreEqual(120, rack.Y, 1e-6);
            Assert.AreEqual(140, seenX, 1e-6);

            s.Press(300, 300);
            // The press at (300, 300) hits only the room. It is selected, yet the drag must leave
            // it at the origin.
            s.Drag(350, 350);
            Assert.AreSame(room, s.SelectedObject);
            Assert.AreEqual(0, room.X);
            Assert.AreEqual(0, room.Y);
        }

        [TestMethod]
        public void DragGoesOnWithTheShapeRedrawnInPlaceOfTheDeletedOne()
        {
            Surface s = new Surface();
            Add(s, "ROOM", 0, 0, 500, 500);
            Add(s, "CRAC", 100, 100, 40, 20);
            // As the window does on each move: the moved shape is deleted and drawn anew.
            s.MouseMove += (o, e) =>
            {
                GraphicObject old = s.SelectedObject;
                s.DeleteSelectedObject();
                s.SelectedObject = Add(s, "CRAC", old.X, old.Y, 40, 20);
            };

            // The handler swaps the selected shape for a fresh copy on every move. The drag must
            // therefore act on the current SelectedObject, adding only the step since the previous
            // pointer position. The first move takes 100 to 110; the copy made at 110 then goes to
            // 120. Re-applying the total offset of 20 to the copy would give 130.
            s.Press(110, 110);
            s.Drag(120, 110);
            s.Drag(130, 110);

            Assert.AreEqual(120, s.SelectedObject.X, 1e-6);
        }

        [TestMethod]
        public void DragMovesPolygonByItsPoints()
        {
            Surface s = new Surface();
            PolygonGraphic block = new PolygonGraphic(Pens.Black, new[] {
                new PointF(100, 100), new PointF(200, 100), new PointF(150, 180) });
            s.DrawingObjects.Add(block);

            s.Press(150, 120);
            // The drag step is (10, -20), so the polygon's points shift: (100, 100) becomes (110,
            // 80) and (150, 180) becomes (160, 160).
            s.Drag(160, 100);

            Assert.AreSame(block, s.SelectedObject);
            Assert.AreEqual(new PointF(110, 80), block.pts[0]);
            Assert.AreEqual(new PointF(160, 160), block.pts[2]);
        }

        [TestMethod]
        public void SavedDesignLoadsBackAsTheSameShapes()
        {
            DesignSurface s = new DesignSurface();
            RectangleGraphic room = Add(s, "ROOM", 40, 40, 600, 400);
            room.Name = "Room1";
            room.Fill = true;
            room.FillColor = Color.DarkSlateGray;
            room.LineColor = Color.Green;
            room.LineWidth = 0.4;
            LineGraphic line = new LineGraphic(100, 250, 300, 250, 1.5, Color.Red);
            s.DrawingObjects.Add(line);
            PolygonGraphic poly = new PolygonGraphic(Pens.SaddleBrown, new[] {
                new PointF(420, 250), new PointF(560.5f, 260), new PointF(520, 380) });
            poly.Type = "BLOCK";
            s.DrawingObjects.Add(poly);
            s.DrawingObjects.Add(new TextGraphic(100, 160, "F-R-T", new Font(FontFamily.GenericMonospace, 20), Color.White));
            s.DrawingObjects.Add(new EllipseGraphic(300, 100, 80, 80));
            // The name is unique so that parallel runs don't collide. The finally block removes
            // the file even when saving or loading throws.
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".gds");
            try
            {
                s.SaveToFile(file);
                s.DeleteAllObjects();
                s.LoadFromFile(file);
            }
            finally
            {
                File.Delete(file);
            }

            // The loaded shapes must come back in the order they were added, with their concrete
            // types intact.
            Assert.AreEqual(5, s.DrawingObjects.Count);
            RectangleGraphic r = (RectangleGraphic)s.DrawingObjects[0];
            Assert.AreEqual("Room1", r.Name);
            Assert.AreEqual("ROOM", r.Type);
            // The rectangle's double fields are truncated to int before the comparison.
            Assert.AreEqual(new Rectangle(40, 40, 600, 400),
                new Rectangle((int)r.X, (int)r.Y, (int)r.Width, (int)r.Height));
            Assert.IsTrue(r.Fill);
            // Color equality also compares the colour's name, so only the ARGB values are
            // compared.
            Assert.AreEqual(Color.DarkSlateGray.ToArgb(), r.FillColor.ToArgb());
            Assert.AreEqual(0.4, r.LineWidth);
            LineGraphic l = (LineGraphic)s.DrawingObjects[1];
            Assert.IsTrue(l.line);
            // Width is expected to be 300 - 100 = 200, taken from the line's two end x values.
            Assert.AreEqual(200, l.Width);
            Assert.AreEqual(Color.Red.ToArgb(), l.LineColor.ToArgb());
            PolygonGraphic p = (PolygonGraphic)s.DrawingObjects[2];
            CollectionAssert.AreEqual(poly.pts, p.pts);
            Assert.AreEqual(Color.SaddleBrown.ToArgb(), p.LineColor.ToArgb());
            Assert.IsInstanceOfType(s.DrawingObjects[3], typeof(TextGraphic));
            Assert.AreEqual(100, s.DrawingObjects[3].X);
            Assert.IsInstanceOfType(s.DrawingObjects[4], typeof(EllipseGraphic));
            // After loading, each shape must point back to the surface's list.
            Assert.AreSame(s.DrawingObjects, r.Container);
        }

        [TestMethod]
        public void DeleteAllObjectsEmptiesTheSurface()
        {
            Surface s = new Surface();
            Add(s, "ROOM", 0, 0, 500, 500);
            Add(s, "RACK", 100, 100, 40, 20);
            // The press selects the rack first, so the test checks that clearing the surface also
            // clears the selection.
            s.Press(110, 110);

            s.DeleteAllObjects();

            Assert.AreEqual(0, s.DrawingObjects.Count);
            Assert.IsNull(s.SelectedObject);
        }
    }
}
