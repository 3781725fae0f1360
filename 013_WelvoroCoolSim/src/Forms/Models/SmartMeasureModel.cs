using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using WinTimer = System.Windows.Forms.Timer;

namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// The Smart Measure tool: two ends, each a picked object, a face of a
    /// room, or a corner, and the distance between them when both are there.
    /// </summary>
    public class SmartMeasureModel : ModelBase
    {
        /// <summary>Which end a pick will set.</summary>
        public const int PickFrom = 0;
        public const int PickTo = 1;
        /// <summary>Neither end is waiting for a pick.</summary>
        public const int PickNone = -1;

        /// <summary>Radius of the end dots and of the line between them.</summary>
        private const double DotRadius = 0.0508;
        private const double LineRadius = 0.015;

        /// <summary>Raised once the tool has closed.</summary>
        public event Action Closing;

        /// <summary>The colour the ends and the line are drawn in.</summary>
        private static readonly Color Ink = new Color(0.102, 0.102, 0.102, 1.0);

        private readonly End[] m_ends = new End[2];
        private int m_armed;
        private bool m_corners;
        private string m_note;

        private GraphicsComm m_graphics;
        private WinTimer m_timer;
        private string m_shown = "";
        private string m_drawn = "";
        private readonly string[] m_markIds = new string[3];
        private bool m_closed;

        /// <summary>One pick made. Kept as the object's id and the fraction
        /// picked on it, never as the geometry itself, so a removed object
        /// drops the end rather than leaving stale geometry.
        /// </summary>
        private sealed class End
        {
            public string Guid;
            public bool IsRoom;
            /// <summary>Fractions 0..1 along each axis of where it sits.</summary>
            public double[] Fraction;
        }

        /// <summary>
        /// Everything the form needs to show, gathered into one place.
        /// </summary>
        public sealed class Reading
        {
            public bool Corners;
            public int Armed;
            public string Unit = "";
            public string FromName, ToName;
            public string FromAt, ToAt;
            public bool HasResult;
            public string Distance, Dx, Dy, Dz;
            public bool Touching;
            public string Note;
            public string Clipboard;
        }

        public SmartMeasureModel(ICommContext context) : base(context)
        {
            m_graphics = (GraphicsComm)((IContainerComm)Context.CurrentApplication)["GraphicsEngine"];
            m_graphics.GeometryClicked += geometryClicked;

            m_timer = new WinTimer();
            m_timer.Interval = 500;
            m_timer.Tick += timer_Tick;
            m_timer.Start();
        }

        public override void Load()
        {
            FireModelPropertyChanged(this, CreateCommandEventArgs("UpdateAndShowDialog",
                new Dictionary<string, object> { { "Reading", read() } }));
        }

        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            switch (args.CommandName)
            {
                case "Mode":
                {
                    object c;
                    bool corners = args.Data.TryGetValue("Corners", out c) && c is bool
                                   && (bool)c;
                    m_corners = corners;
                    m_note = null;
                    refresh();
                    break;
                }
                case "Change":
                {
                    // Only PickFrom and PickTo may be asked for; any other
                    // number is ignored.
                    object s;
                    if (args.Data.TryGetValue("Slot", out s) && s is int &&
                        ((int)s == SmartMeasureModel.PickFrom ||
                         (int)s == SmartMeasureModel.PickTo))
                    {
                        m_armed = (int)s;
                        m_note = null;
                        refresh();
                    }
                    break;
                }
                case "StartOver":
                    m_ends[0] = null;
                    m_ends[1] = null;
                    m_armed = PickFrom;
                    m_note = null;
                    refresh();
                    break;

                case "Close":
                    Close();
                    break;
            }
        }

        public bool IsCurrent
        {
            get { return !m_closed &&
                  ReferenceEquals(Context.CurrentMainApplication.Session.CurrentContext.CurrentRootDocument, CoolSimDocument); }
        }

        /// <summary>
        /// The whole picture at once, computed rather than cached.
        /// </summary>
        public Reading Current
        {
            get { return read(); }
        }

        //---------------Picking----------------

        private void geometryClicked(IGeometryComm geometry)
        {
            if (m_closed || geometry == null)
                return;

            double[] min, max;
            if (!box(geometry, out min, out max))
                return;

            double x = geometry.CurrentClickedPosition.First;
            double y = geometry.CurrentClickedPosition.Second;
            double z = geometry.CurrentClickedPosition.Third;

            var picked = new End
            {
                Guid = geometry.GUID,
                IsRoom = geometry is Room,
                Fraction = MeasureGeometry.Fraction(min, max, new[] { x, y, z })
            };

            // With no end armed, the pick goes to From and To is cleared, so a third pick begins a
            // new measurement.
            int slot = m_armed == PickNone ? PickFrom : m_armed;
            // With both ends set, a new pick starts a fresh measurement.
            if (m_armed == PickNone)
                m_ends[PickTo] = null;

            // The same object cannot be both ends of a gap.
            End other = m_ends[1 - slot];
            // Rooms and corner mode are exempt: two faces of one room, or two corners of one
            // object, are valid ends.
            if (!m_corners && !picked.IsRoom && other != null && other.Guid == picked.Guid)
            {
                // slot is the end being set, so the message names the other end, which holds this
                // object.
                m_note = "Already picked for " + (slot == PickTo ? "From" : "To") + ". Click another object.";
                refresh();
                return;
            }

            m_ends[slot] = picked;
            m_note = null;

            // Arm whichever end is still missing, or none when both are set.
            m_armed = m_ends[0] == null ? PickFrom : m_ends[1] == null ? PickTo : PickNone;
            refresh();
        }

        /// <summary>
        /// Closes the tool once another document has become current;
        /// otherwise keeps the reading up to date.
        /// </summary>
        private void timer_Tick(object sender, EventArgs e)
        {
            if (m_closed)
                return;

            // The timer is the only watch on the active document, so a switch can take up to 500
            // ms to close the tool.
            if (!ReferenceEquals(
                    Context.CurrentMainApplication.Session.CurrentContext.CurrentRootDocument,
                    CoolSimDocument))
            {
                FireModelPropertyChanged(this,
                    CreateCommandEventArgs("CloseTool",
                        new Dictionary<string, object>()));
                Close();
                return;
            }

            refresh();
        }

        private void refresh()
        {
            for (int i = 0; i < 2; i++)
            {
                // An end whose object no longer exists is dropped and picking re-arms: To if From
                // survives, otherwise From.
                if (m_ends[i] != null && geometryOf(m_ends[i]) == null)
                {
                    m_ends[i] = null;
                    m_armed = m_ends[0] != null ? PickTo : PickFrom;
                }
            }

            double[] from, to;
            Reading reading = read(out from, out to);

            string shown = signature(reading);
            // The view is only reloaded when what it shows has changed, since this runs on every
            // timer tick.
            if (shown != m_shown)
            {
                m_shown = shown;
                FireModelPropertyChanged(this, CreateCommandEventArgs("ReloadData",
                    new Dictionary<string, object> { { "Reading", reading } }));
            }

            draw(from, to);
        }

        private static string signature(Reading r)
        {
            // The unit separator character keeps adjacent fields from running together, so
            // "ab"+"c" and "a"+"bc" differ; Clipboard is left out as it follows from the rest.
            return string.Join("\u001F", new string[] {
                r.Corners.ToString(), r.Armed.ToString(),
                r.FromName, r.ToName, r.FromAt, r.ToAt, r.Unit,
                r.HasResult.ToString(), r.Distance, r.Dx, r.Dy, r.Dz,
                r.Touching.ToString(), r.Note });
        }

        //---------------The arithmetic----------------

        /// <summary>
        /// Out points are the same points the drawing uses, kept together
        /// so the two cannot disagree about where a distance was taken from.
        /// </summary>
        private Reading read()
        {
            double[] from, to;
            return read(out from, out to);
        }

        private Reading read(out double[] fromPoint, out double[] toPoint)
        {
            string unit = CoolSimApplication.GetPreferredUnitsForQuantity("Length", Context);

            var reading = new Reading { Corners = m_corners, Armed = m_armed,
                                        Unit = unit, Note = m_note };

            fromPoint = null;
            toPoint = null;

            double[][] boxes = new double[2][];
            double[][] boxesMax = new double[2][];
            double[][] hits = new double[2][];
            for (int i = 0; i < 2; i++)
            {
                End end = m_ends[i];
                IGeometryComm g = end == null ? null : geometryOf(end);
                if (g == null)
                    continue;

                double[] min, max;
                if (!box(g, out min, out max))
                    continue;

                // The stored fraction is mapped back onto the current box, so an end follows its
                // object when it moves or resizes.
                double[] point = MeasureGeometry.At(min, max, end.Fraction);

                // A room is measured from the face that was picked.
                if (end.IsRoom)
                    MeasureGeometry.FaceOf(min, max, point, out min, out max);

                boxes[i] = min;
                boxesMax[i] = max;
                // A room end lies on its picked face; any other end snaps to the nearest corner of
                // the object's box.
                hits[i] = end.IsRoom ? MeasureGeometry.OntoFace(min, max, point)
                                     : MeasureGeometry.SnapToCorner(min, max, point);

                string name = nameOf(g, end, min, max);
                string at = m_corners ? coordinates(hits[i], unit) : null;

                if (i == 0) { reading.FromName = name; reading.FromAt = at; }
                else        { reading.ToName = name;   reading.ToAt = at; }
            }

            if (boxes[0] == null || boxes[1] == null)
            {
                // With only From set, a corner-mode dot still marks it; gap mode draws nothing
                // until both ends exist.
                if (boxes[0] != null)
                    fromPoint = m_corners ? hits[0] : null;
                return reading;
            }

            double gap;
            if (m_corners)
            {
                fromPoint = hits[0];
                toPoint = hits[1];
                gap = MeasureGeometry.Distance(fromPoint, toPoint);
            }
            else
            {
                // In gap mode the points are the nearest points between the two boxes, so Dx, Dy
                // and Dz are the separation along each axis.
                gap = MeasureGeometry.Gap(boxes[0], boxesMax[0], boxes[1], boxesMax[1],
                                          out fromPoint, out toPoint);
            }

            reading.HasResult = true;
            // Exact zero only: boxes that touch or overlap report Touching.
            reading.Touching = gap == 0;
            reading.Distance = length(gap, unit);
            reading.Dx = length(Math.Abs(toPoint[0] - fromPoint[0]), unit);
            reading.Dy = length(Math.Abs(toPoint[1] - fromPoint[1]), unit);
            reading.Dz = length(Math.Abs(toPoint[2] - fromPoint[2]), unit);

            reading.Clipboard = (m_corners ? "Corner to corner" : "Gap") + " from "
                + reading.FromName + " to " + reading.ToName + ": "
                + reading.Distance + " " + unit
                + " (X " + reading.Dx + ", Y (height) " + reading.Dy
                + ", Z " + reading.Dz + ")";

            return reading;
        }

        /// <summary>
        /// The name shown for an end. A rack or tile in a named row carries
        /// the row's name; a pick of a room says which face was meant.
        /// </summary>
        private string nameOf(IGeometryComm geometry, End end, double[] min, double[] max)
        {
            string name = string.IsNullOrEmpty(geometry.Name)
                        ? geometry.GetType().Name
                        : geometry.Name;

            if (end.IsRoom)
            {
                // A floor or ceiling is flat in height; anything else is a wall.
                if (min[1] == max[1])
                    return name + (end.Fraction[1] < 0.5 ? ", floor" : ", ceiling");
                return name + ", wall";
            }

            IGeometryComm parent = geometry is Rack || geometry is Tile
                                 ? geometry.GetGeometryParent(Context) : null;

            if ((parent is RackRow || parent is TileRow) && !string.IsNullOrEmpty(parent.Name))
                return name + " in " + parent.Name;

            return name;
        }

        private string length(double baseValue, string unit)
        {
            UnitsManager units = UnitsManager.Instance;
            string baseUnit = units.GetQuantityBaseUnits("Length");
            // Values are held in the base length unit and converted only when another unit is
            // preferred.
            double shown = unit == baseUnit
                         ? baseValue
                         : units.ConvertDouble(baseValue, "Length",
                                               baseUnit, unit);
            return MeasureGeometry.Format(shown, unit);
        }

        /// <summary>All three axes of a point, in the given unit.</summary>
        private string coordinates(double[] p, string unit)
        {
            return length(p[0], unit) + ", " + length(p[1], unit) + ", "
                 + length(p[2], unit) + " " + unit;
        }

        //---------------The world----------------

        private IGeometryComm geometryOf(End end)
        {
            if (!GuidComm.HasGuid(end.Guid))
                return null;
            // Returns null when the id is no longer registered or names something that is not
            // geometry.
            return GuidComm.GetComm(end.Guid, Context) as IGeometryComm;
        }

        /// <summary>
        /// The object's box. False when it can't be had or isn't finite.
        /// </summary>
        private bool box(IGeometryComm geometry, out double[] min, out double[] max)
        {
            min = max = null;

            CBTuple<DoubleTriple> b;
            try
            {
                // A duct's box is taken from its size: see ductBounds.
                b = geometry is NewDuct
                  ? ductBounds(geometry)
                  : geometry.GetBounds(Context);
            }
            catch (Exception)
            {
                return false;
            }

            min = new[] { Math.Min(b.First.X, b.Second.X),
                          Math.Min(b.First.Y, b.Second.Y),
                          Math.Min(b.First.Z, b.Second.Z) };
            max = new[] { Math.Max(b.First.X, b.Second.X),
                          Math.Max(b.First.Y, b.Second.Y),
                          Math.Max(b.First.Z, b.Second.Z) };

            // A non-finite coordinate would poison the distance and the drawing, so such a box is
            // refused.
            for (int i = 0; i < 3; i++)
                if (double.IsNaN(min[i]) || double.IsInfinity(min[i]) ||
                    double.IsNaN(max[i]) || double.IsInfinity(max[i]))
                    return false;

            return true;
        }

        /// <summary>
        /// The box a duct occupies: its size, centred on its translation.
        /// </summary>
        private static CBTuple<DoubleTriple> ductBounds(IGeometryComm geom)
        {
            // Half extents around the translation; a size of 2 at x = 5 spans 4 to 6.
            double hx = geom.Size.X.Value * 0.5;
            double hy = geom.Size.Y.Value * 0.5;
            double hz = geom.Size.Z.Value * 0.5;
            double cx = geom.Transform.Translation.X.Value;
            double cy = geom.Transform.Translation.Y.Value;
            double cz = geom.Transform.Translation.Z.Value;

            return new CBTuple<DoubleTriple>()
            {
                First = new DoubleTriple() { First = cx - hx, Second = cy - hy, Third = cz - hz },
                Second = new DoubleTriple() { First = cx + hx, Second = cy + hy, Third = cz + hz }
            };
        }

        //---------------The picture----------------

        /// <summary>
        /// Two small spheres and a thin rod between them, not selectable, so
        /// they can never be picked as an end themselves.
        /// </summary>
        private void draw(double[] from, double[] to)
        {
            // Redrawing is skipped when the end points are unchanged, keyed on round-trip text so
            // tiny moves still count.
            string shown = from == null ? "" : key(from) + "|" + (to == null ? "" : key(to));
            if (shown == m_drawn)
                return;

            m_drawn = shown;
            erase();

            if (from == null)
                return;

            m_markIds[0] = add(dot(from));
            // Coincident ends get one dot and no line, since a zero-length cylinder has no
            // direction to turn onto.
            if (to != null && MeasureGeometry.Distance(from, to) > 0)
            {
                m_markIds[1] = add(dot(to));
                m_markIds[2] = add(line(from, to));
            }
        }

        private static string key(double[] p)
        {
            return p[0].ToString("R") + "," + p[1].ToString("R") + "," + p[2].ToString("R");
        }

        private static SphereObject dot(double[] p)
        {
            var s = new SphereObject { Radius = DotRadius };
            s.Color = Ink;
            s.Selectable = false;       // never a target for a measurement
            s.Translation.Set(p[0], p[1], p[2]);
            return s;
        }

        /// <summary>The line is drawn as a cylinder along Z, turned onto the
        /// run and centred between its ends.</summary>
        private static CylinderObject line(double[] p, double[] q)
        {
            double[] axis;
            double angle;
            MeasureGeometry.TurnZOnto(p, q, out axis, out angle);

            var c = new CylinderObject
            {
                Length = MeasureGeometry.Distance(p, q),
                Radius = LineRadius,
                Axis = Welvoro.Graphics.Base.Axis.Z
            };
            c.Color = Ink;
            c.Selectable = false;
            // The cylinder is centred at the midpoint so that, with the rotation, it runs from p
            // to q.
            c.Translation.Set(0.5 * (p[0] + q[0]), 0.5 * (p[1] + q[1]), 0.5 * (p[2] + q[2]));
            c.Rotation.Set(axis[0], axis[1], axis[2], angle);
            return c;
        }

        private string add(GraphicsObject shape)
        {
            // Each mark gets a fresh id so it can be deleted later by that id alone.
            string id = System.Guid.NewGuid().ToString();
            CoolSimDocument.GraphicsEngine.CreateObject(id, shape);
            return id;
        }

        private void erase()
        {
            for (int i = 0; i < m_markIds.Length; i++)
            {
                if (m_markIds[i] != null)
                {
                    CoolSimDocument.GraphicsEngine.Delete(m_markIds[i]);
                    m_markIds[i] = null;
                }
            }
        }

        //---------------Closing----------------

        /// <summary>Removes what it drew, stops the timer and stops
        /// listening for picks. Safe to call twice.</summary>
        public void Close()
        {
            // m_closed is set before any cleanup so a tick or pick arriving during Close does
            // nothing.
            if (m_closed)
                return;
            m_closed = true;

            m_timer.Stop();
            m_timer.Dispose();
            m_graphics.GeometryClicked -= geometryClicked;

            erase();
            // Cleared so a later draw would not mistake the erased marks for ones still shown.
            m_drawn = "";

            // Copied first so a handler removed concurrently does not leave a null to invoke.
            var closing = Closing;
            if (closing != null)
                closing();
        }
    }
}
