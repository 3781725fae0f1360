/*
 * Validates and records connections between two placed equipment objects, then draws each
 * connection as a chain of thin, axis-aligned plane segments. The only entry point that stores the
 * context is CreateLinePath. It rejects disallowed type pairings with a warning box and, if asked,
 * records each object's GUID in the other's attached-object lists. It then takes the closest pair
 * of candidate midpoints in the X-Z plane and works out which side of its bounding box each point
 * lies on. From those two sides it picks one of four createLineCon methods, which build two or
 * three segments and add each one to both objects' AttachedLinesGUID lists. The context, points,
 * axes and direction vector live on the shared singleton, so the createLineCon methods rely on a
 * CreateLinePath call having run first.
 */
using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Base;
using System;
using System.Collections.Generic;
using System.Linq;
using Aml = Welvoro.Comm.AtomLists;

namespace Welvoro.Comm.Graphics.ViewSpec
{
    /// <summary>
    /// One shared instance holds the state of the most recent connection: the chosen endpoints,
    /// their box sides and the offset between them. Each CreateLinePath call overwrites that state.
    /// </summary>
    public sealed class CanvasLineManager
    {
        /// <summary>
        /// Filled lazily by Instance on first access. The private constructor means this getter is
        /// the only way to obtain an instance.
        /// </summary>
        private static CanvasLineManager instance = null;
        public static CanvasLineManager Instance
        {
            get
            {
                // The instance is created on the first read, and every later read returns that
                // same object.
                if (instance == null)
                {
                    instance = new CanvasLineManager();
                }
                return instance;
            }
        }

        /// <summary>
        /// Set at the start of CreateLinePath and used whenever a createLineCon method builds a
        /// GeometryPlaneComm. If a createLineCon method is called before any CreateLinePath, it
        /// passes whatever this holds, initially null.
        /// </summary>
        private ICommContext context { get; set; }
        /// <summary>
        /// Replaced with a new triplet on each CreateLinePath call and then overwritten in place
        /// with the coordinates of the closest midpoint on the first object.
        /// </summary>
        public Aml.TripletComm FirstPoint { get; set; }
        public Aml.TripletComm SecondPoint { get; set; }
        /// <summary>
        /// Declared here, but CreateLinePath does not write it.
        /// </summary>
        public Aml.TripletComm ClickedPoint { get; set; }
        /// <summary>
        /// SecondPoint minus FirstPoint on every axis. The createLineCon methods use only the signs
        /// of its X and Z parts to choose which way each segment runs.
        /// </summary>
        public Aml.TripletComm DirectionVector { get; set; }
        /// <summary>
        /// Records which box face the first endpoint sits on. Axis.Z means its X equals one of the
        /// box's X bounds, so the path leaves along X first. Axis.X means its Z matched, so the
        /// path leaves along Z first.
        /// </summary>
        public Axis FirstPointAxis { get; set; }
        public Axis SecondPointAxis { get; set; }
        public List<CBTuple<DoubleTriple>> BBList { get; set; }
        public List<string> ConnectedLines { get; set; }
        /// <summary>
        /// Not written by CreateLinePath, which keeps its own local of the same name.
        /// </summary>
        public double Distance { get; set; }

        private CanvasLineManager()
        {
        }

        /// <summary>
        /// Runs the checks, updates both objects' link lists when addToList is true, picks the
        /// endpoints, and calls one createLineCon method. Any rejection shows a warning and returns
        /// before any segment is drawn. Both geometries must be GeometryComm instances because of
        /// the casts. With addToList false, only the drawing steps run, and the existing
        /// attached-object lists are left as they are.
        /// </summary>
        public void CreateLinePath(List<DoubleTriple> FirstObjectMidPoints, List<DoubleTriple> SecondObjectMidPoints, CBTuple<DoubleTriple> FirstBBox, CBTuple<DoubleTriple> SecondBBox, IGeometryComm FirstGeom, IGeometryComm SecondGeom, ICommContext context, bool addToList = true)
        {
            // This must come before the dispatch below, because the createLineCon methods build
            // their planes with this stored context.
            this.context = context;
            var valuesDictionary = new Dictionary<string, object>();
            double pointDistance = 0.0;

            // Fresh triplets are made on every call so that values from the previous connection
            // are not carried over. If no midpoint pair qualifies below, they stay as newly
            // constructed.
            FirstPoint = new Aml.TripletComm();
            SecondPoint = new Aml.TripletComm();

            // Crac and Chiller may not be joined in either order. This check runs before any list
            // is created or changed.
            if (FirstGeom.Type == "Crac" && SecondGeom.Type == "Chiller" ||
                FirstGeom.Type == "Chiller" && SecondGeom.Type == "Crac")
            {
                DaylightMessageBox.Show("An AHU can't connect directly to a chiller.\nConnect them through a pump.", "Energy Prediction", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                return;
            }

            if (FirstGeom.Type == "Crac" && SecondGeom.Type == "CoolingTower" ||
                FirstGeom.Type == "CoolingTower" && SecondGeom.Type == "Crac")
            {
                DaylightMessageBox.Show("An AHU can't connect directly to a cooling tower.\nConnect the cooling tower to a chiller through a pump.", "Energy Prediction", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                return;
            }

            // Compares the type strings exactly. For example, two "Pump" objects are rejected
            // here, before any other rule is tried.
            if (FirstGeom.Type == SecondGeom.Type)
            {
                DaylightMessageBox.Show("Two objects of the same type can't be connected.", "Energy Prediction", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                return;
            }

            // The line lists are created even when addToList is false, because every createLineCon
            // method adds segments to both of them. Later rejections (pump and RackRow rules) can
            // still return after this point, leaving the lists empty but no longer null.
            if (((GeometryComm)FirstGeom).AttachedLinesGUID == null)
            {
                ((GeometryComm)FirstGeom).AttachedLinesGUID = new List<GeometryComm>();
            }

            if (((GeometryComm)SecondGeom).AttachedLinesGUID == null)
            {
                ((GeometryComm)SecondGeom).AttachedLinesGUID = new List<GeometryComm>();
            }

            // Only when links are being recorded are the two attached-object lists prepared. The
            // GUID strings go in AttachedObjectsList and the resolved objects go in
            // AttachedObjectsListForEP.
            if (addToList)
            {
                if (((GeometryComm)FirstGeom).AttachedObjectsListForEP == null)
                {
                    ((GeometryComm)FirstGeom).AttachedObjectsListForEP = new List<GeometryComm>();
                }

                if (((GeometryComm)SecondGeom).AttachedObjectsListForEP == null)
                {
                    ((GeometryComm)SecondGeom).AttachedObjectsListForEP = new List<GeometryComm>();
                }


                if (((GeometryComm)FirstGeom).AttachedObjectsList == null)
                {
                    ((GeometryComm)FirstGeom).AttachedObjectsList = new Aml.StringListComm();
                }

                if (((GeometryComm)SecondGeom).AttachedObjectsList == null)
                {
                    ((GeometryComm)SecondGeom).AttachedObjectsList = new Aml.StringListComm();
                }

            }

            // A pump that already has an attached object whose Name contains "CoolingTower" may
            // not also join a Crac. The rule tests names, not types, so it depends on the naming
            // of attached objects.
            if (FirstGeom.Type == "Pump" && SecondGeom.Type == "Crac")
            {
                List<string> AttachedObjsList = new List<string>();
                foreach (StringComm item in ((GeometryComm)FirstGeom).AttachedObjectsList)
                {
                    // Each stored GUID string is resolved back to its object through SearchManager
                    // so its Name can be read. The cast assumes the lookup returns a GeometryComm.
                    GeometryComm AttachedObject = (GeometryComm)SearchManager.Instance.GetGuidById(item.DisplayValue, context);
                    AttachedObjsList.Add(AttachedObject.Name);
                }
                // FirstOrDefault returns null when no name matches. For example, attached names
                // "Chiller1" and "CoolingTower2" give "CoolingTower2", and the connection is
                // refused.
                var result = AttachedObjsList.FirstOrDefault(stringToCheck => stringToCheck.Contains("CoolingTower"));

                if (result != null && result.Contains("CoolingTower"))
                {
                    DaylightMessageBox.Show("This pump can't also connect to an AHU.\nIt's already connected to a cooling tower, which makes it a condenser-water pump.", "Energy Prediction", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                    return;
                }
            }

            // Same rule with the AHU passed first. The names scanned are those attached to
            // SecondGeom.
            if (FirstGeom.Type == "Crac" && SecondGeom.Type == "Pump")
            {
                List<string> AttachedObjsList = new List<string>();
                foreach (StringComm item in ((GeometryComm)SecondGeom).AttachedObjectsList)
                {
                    GeometryComm AttachedObject = (GeometryComm)SearchManager.Instance.GetGuidById(item.DisplayValue, context);
                    AttachedObjsList.Add(AttachedObject.Name);
                }
                var result = AttachedObjsList.FirstOrDefault(stringToCheck => stringToCheck.Contains("CoolingTower"));

                if (result != null && result.Contains("CoolingTower"))
                {
                    DaylightMessageBox.Show("This pump can't also connect to an AHU.\nIt's already connected to a cooling tower, which makes it a condenser-water pump.", "Energy Prediction", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                    return;
                }
            }

            // The mirror rule: a pump already linked to an object whose Name contains "Crac" may
            // not also join a CoolingTower. The pump's own list is scanned because it is FirstGeom
            // here.
            if (FirstGeom.Type == "Pump" && SecondGeom.Type == "CoolingTower")
            {
                List<string> AttachedObjsList = new List<string>();
                foreach (StringComm item in ((GeometryComm)FirstGeom).AttachedObjectsList)
                {
                    GeometryComm AttachedObject = (GeometryComm)SearchManager.Instance.GetGuidById(item.DisplayValue, context);
                    AttachedObjsList.Add(AttachedObject.Name);
                }
                var result = AttachedObjsList.FirstOrDefault(stringToCheck => stringToCheck.Contains("Crac"));

                if (result != null && result.Contains("Crac"))
                {
                    DaylightMessageBox.Show("This pump can't also connect to a cooling tower.\nIt's already connected to an AHU, which makes it a chilled-water pump.", "Energy Prediction", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                    return;
                }
            }

            // Same rule with the cooling tower passed first. The names scanned are those attached
            // to SecondGeom.
            if (FirstGeom.Type == "CoolingTower" && SecondGeom.Type == "Pump")
            {
                List<string> AttachedObjsList = new List<string>();
                foreach (StringComm item in ((GeometryComm)SecondGeom).AttachedObjectsList)
                {
                    GeometryComm AttachedObject = (GeometryComm)SearchManager.Instance.GetGuidById(item.DisplayValue, context);
                    AttachedObjsList.Add(AttachedObject.Name);
                }
                var result = AttachedObjsList.FirstOrDefault(stringToCheck => stringToCheck.Contains("Crac"));

                if (result != null && result.Contains("Crac"))
                {
                    DaylightMessageBox.Show("This pump can't also connect to a cooling tower.\nIt's already connected to an AHU, which makes it a chilled-water pump.", "Energy Prediction", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                    return;
                }
            }

            // Rack rows are rejected in either position. This test runs before the attached lists
            // are updated.
            if (FirstGeom.Type == "RackRow" || SecondGeom.Type == "RackRow")
            {
                DaylightMessageBox.Show("A rack row can't be connected to other objects.", "Energy Prediction", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning);
                return;
            }

            // The link is recorded in both directions so that each object lists the other. Each
            // side is checked and added on its own, so a link missing on one side is still added
            // there.
            if (addToList)
            {
                StringComm tempSecondObjGuid = new StringComm(SecondGeom.GUID);
                // Contains is given a newly built StringComm. Whether it finds an existing entry
                // therefore depends on how StringComm defines equality.
                if (!((GeometryComm)FirstGeom).AttachedObjectsList.Contains(tempSecondObjGuid)) 
                {
                    StringComm secondObjGuid = new StringComm(SecondGeom.GUID);
                    ((GeometryComm)FirstGeom).AttachedObjectsList.Add(secondObjGuid);

                    // The GUID is resolved to its object and appended right after the string. This
                    // keeps AttachedObjectsListForEP in the same order as the GUID entries added
                    // here.
                    GeometryComm AttachedObject = (GeometryComm)SearchManager.Instance.GetGuidById(secondObjGuid.DisplayValue, context);
                    ((GeometryComm)FirstGeom).AttachedObjectsListForEP.Add(AttachedObject);
                }

                StringComm tempFirstObjGuid = new StringComm(FirstGeom.GUID);
                if (!((GeometryComm)SecondGeom).AttachedObjectsList.Contains(tempFirstObjGuid)) 
                {
                    StringComm firstObjGuid = new StringComm(FirstGeom.GUID);
                    ((GeometryComm)SecondGeom).AttachedObjectsList.Add(firstObjGuid);

                    GeometryComm AttachedObject = (GeometryComm)SearchManager.Instance.GetGuidById(firstObjGuid.DisplayValue, context);
                    ((GeometryComm)SecondGeom).AttachedObjectsListForEP.Add(AttachedObject);
                }
            }

            // Holds the chosen endpoints and their distance under fixed keys. Nothing else in this
            // method reads it.
            valuesDictionary = new Dictionary<string, object>();

            // Acts as both the running minimum and a cutoff. Only pairs closer than 100 units can
            // be chosen, and because the test is strict, the first pair found wins a tie.
            double Distance = 100;
            var firstPoint = new Aml.TripletComm();
            var secondPoint = new Aml.TripletComm();

            // Every midpoint of the first object is compared with every midpoint of the second.
            // For example, first midpoints (0,0,0) and (10,0,0) against a second midpoint (3,0,4)
            // give distances 5 and about 8.06, so the pair with (0,0,0) is kept.
            foreach (var mp1 in FirstObjectMidPoints)
            {
                foreach (var mp2 in SecondObjectMidPoints)
                {
                    // The distance uses X and Z only, so height makes no difference to which pair
                    // is chosen. Y is still copied into the endpoints.
                    pointDistance = Math.Sqrt((Math.Pow(mp1.X - mp2.X, 2) + (Math.Pow(mp1.Z - mp2.Z, 2))));
                    if (pointDistance < Distance)
                    {
                        Distance = pointDistance;
                        FirstPoint.X.Value = mp1.X;
                        FirstPoint.Y.Value = mp1.Y;
                        FirstPoint.Z.Value = mp1.Z;
                        SecondPoint.X.Value = mp2.X;
                        SecondPoint.Y.Value = mp2.Y;
                        SecondPoint.Z.Value = mp2.Z;

                        // The locals end up pointing at the same objects as the FirstPoint and
                        // SecondPoint properties. From then on the axis tests and the dispatch
                        // read the same coordinates. If no pair qualifies, the locals stay as
                        // their own separate empty triplets.
                        firstPoint = FirstPoint;
                        secondPoint = SecondPoint;
                    }
                }
            }

            valuesDictionary.Add("FirstPoint", firstPoint);
            valuesDictionary.Add("SecondPoint", secondPoint);
            valuesDictionary.Add("Distance", Distance);

            // An endpoint whose X exactly equals either X bound of its box lies on a face facing
            // along X, so it is classed as Axis.Z. Otherwise an exact Z match gives Axis.X. If
            // neither matches, the property keeps the value it had before this call. For example,
            // box X bounds 0 and 2 and a point at X=2 give Axis.Z.
            if (firstPoint.X.Value == FirstBBox.First.X ||
                firstPoint.X.Value == FirstBBox.Second.X)
            {
                FirstPointAxis = Axis.Z;
            }
            else if (firstPoint.Z.Value == FirstBBox.First.Z ||
                firstPoint.Z.Value == FirstBBox.Second.Z)
            {
                FirstPointAxis = Axis.X;
            }


            // The second endpoint is classed against its own box by the same exact comparisons.
            if (secondPoint.X.Value == SecondBBox.First.X ||
                secondPoint.X.Value == SecondBBox.Second.X)
            {
                SecondPointAxis = Axis.Z;
            }
            else if (secondPoint.Z.Value == SecondBBox.First.Z ||
                secondPoint.Z.Value == SecondBBox.Second.Z)
            {
                SecondPointAxis = Axis.X;
            }


            // Only the signs of X and Z are used later. A zero component counts as non-negative in
            // every branch test.
            DirectionVector = new Aml.TripletComm();
            DirectionVector.X.Value = secondPoint.X.Value -firstPoint.X.Value;
            DirectionVector.Y.Value = secondPoint.Y.Value - firstPoint.Y.Value;
            DirectionVector.Z.Value = secondPoint.Z.Value - firstPoint.Z.Value;

            // Each of the four axis combinations selects its own routing shape. If either axis
            // holds a value outside these pairs, no segment is drawn.
            if (FirstPointAxis == Axis.Z && SecondPointAxis == Axis.Z)
            {
                createLineConZZ(FirstPoint, SecondPoint, DirectionVector, FirstGeom, SecondGeom);
            }
            else if (FirstPointAxis == Axis.Z && SecondPointAxis == Axis.X)
            {
                createLineConZX(FirstPoint, SecondPoint, DirectionVector, FirstGeom, SecondGeom);
            }
            else if (FirstPointAxis == Axis.X && SecondPointAxis == Axis.X)
            {
                createLineConXX(FirstPoint, SecondPoint, DirectionVector, FirstGeom, SecondGeom);
            }
            else if (FirstPointAxis == Axis.X && SecondPointAxis == Axis.Z)
            {
                createLineConXZ(FirstPoint, SecondPoint, DirectionVector, FirstGeom, SecondGeom);
            }

            // Both tuples are changed only after the axis tests have read them. This affects only
            // whatever reads these tuples after this call.
            FirstBBox.First.X = 0;
            FirstBBox.First.Y = 0;
            FirstBBox.First.Z = 0;

            SecondBBox.Second.X = 0;
            SecondBBox.Second.Y = 0;
            SecondBBox.Second.Z = 0;
        }

        /// <summary>
        /// Returns the two boxes as [first, second]. It returns null if either key is missing or
        /// holds something other than a CBTuple&lt;DoubleTriple&gt;. For example, a dictionary with
        /// only "FirstBoundingBox" gives null.
        /// </summary>
        public static List<CBTuple<DoubleTriple>> getBBData(Dictionary<string, object> dict)
        {
            if (!dict.ContainsKey("FirstBoundingBox") || !(dict["FirstBoundingBox"] is CBTuple<DoubleTriple>) ||
                !dict.ContainsKey("SecondBoundingBox") || !(dict["SecondBoundingBox"] is CBTuple<DoubleTriple>))
            {
                return null;
            }

            var firstBoundingBox = (CBTuple<DoubleTriple>)dict["FirstBoundingBox"];
            var secondBoundingBox = (CBTuple<DoubleTriple>)dict["SecondBoundingBox"];

            return new List<CBTuple<DoubleTriple>>() { firstBoundingBox, secondBoundingBox };
        }

        public void DeleteLinesOnObjectMoved(StringComm lineGuid)
        {
            
        }

        /// <summary>
        /// Draws a Z-shaped path of three segments for two endpoints that both leave along X. It
        /// runs half the X gap, then the full Z gap, then the other half of the X gap. For example,
        /// from (0,0,0) to (4,0,2): X from 0 to 2 at Z=0, Z from 0 to 2 at X=2, then X from 2 to 4
        /// at Z=2. Each segment is added to both objects' line lists.
        /// </summary>
        public void createLineConZZ(Aml.TripletComm FirstPoint, Aml.TripletComm SecondPoint, Aml.TripletComm DirectionVector, IGeometryComm FirstGeom, IGeometryComm SecondGeom)
        {
            List<string> pointsList = new List<string>();

            // Absolute gaps are used for the sizes. The branches below take the direction from the
            // sign of DirectionVector.
            double distX = Math.Abs(SecondPoint.X.Value - FirstPoint.X.Value);
            double distZ = Math.Abs(SecondPoint.Z.Value - FirstPoint.Z.Value);
            double HalfZ = distZ * 0.5;
            double HalfX = distX * 0.5;

            // Positive X and positive Z. Every segment is a plane with SizeY 0 and a fixed small
            // size across its run, and Translation sets the segment's centre, so each centre sits
            // at its start plus half its length.
            if (DirectionVector.X.Value >= 0 && DirectionVector.Z.Value >= 0)
            {
                GeometryPlaneComm PlaneComm = new GeometryPlaneComm(context);
                PlaneObject plane = new PlaneObject();

                // First leg: half the X gap, centred a quarter of the X gap past the start. For a
                // gap of 4 it spans X 0 to 2.
                plane.SizeX = (float)HalfX;
                plane.SizeY = 0;
                plane.SizeZ = 0.005291667f;
                plane.Translation.Set(FirstPoint.X.Value + plane.SizeX * 0.5, FirstPoint.Y.Value, FirstPoint.Z.Value);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                // Middle leg along Z at the X midpoint, centred half the Z gap from the start so
                // that it spans the whole Z gap.
                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();

                plane.SizeX = 0.005291667f; ;
                plane.SizeY = 0;
                plane.SizeZ = (float)distZ;
                plane.Translation.Set(FirstPoint.X.Value + HalfX, FirstPoint.Y.Value, FirstPoint.Z.Value + HalfZ);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                // Last leg: the remaining half of the X gap at the far Z. It is centred at three
                // quarters of the X gap, so it ends at the second point's X.
                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();

                plane.SizeX = (float)HalfX;
                plane.SizeY = 0;
                plane.SizeZ = 0.005291667f;
                plane.Translation.Set(FirstPoint.X.Value + HalfX + plane.SizeX * 0.5, FirstPoint.Y.Value, FirstPoint.Z.Value + distZ);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);
            }
            else if (DirectionVector.X.Value >= 0 && DirectionVector.Z.Value < 0)
            {
                pointsList.Clear();

                // Same three legs with Z mirrored: the middle leg is centred below the start, and
                // the last leg lies at the start's Z minus the gap.
                GeometryPlaneComm PlaneComm = new GeometryPlaneComm(context);
                PlaneObject plane = new PlaneObject();

                plane.SizeX = (float)HalfX;
                plane.SizeY = 0;
                plane.SizeZ = 0.005291667f;
                plane.Translation.Set(FirstPoint.X.Value + plane.SizeX * 0.5, FirstPoint.Y.Value, FirstPoint.Z.Value);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();

                plane.SizeX = 0.005291667f; ;
                plane.SizeY = 0;
                plane.SizeZ = (float)distZ;
                plane.Translation.Set(FirstPoint.X.Value + HalfX, FirstPoint.Y.Value, FirstPoint.Z.Value - HalfZ);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();

                plane.SizeX = (float)HalfX;
                plane.SizeY = 0;
                plane.SizeZ = 0.005291667f;
                plane.Translation.Set(FirstPoint.X.Value + HalfX + plane.SizeX * 0.5, FirstPoint.Y.Value, FirstPoint.Z.Value - distZ);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);
            }
            else if (DirectionVector.X.Value < 0 && DirectionVector.Z.Value < 0)
            {
                pointsList.Clear();

                // Both X and Z are negative: every leg runs toward smaller X and smaller Z, so
                // each offset is subtracted.
                GeometryPlaneComm PlaneComm = new GeometryPlaneComm(context);
                PlaneObject plane = new PlaneObject();

                plane.SizeX = (float)HalfX;
                plane.SizeY = 0;
                plane.SizeZ = 0.005291667f;
                plane.Translation.Set(FirstPoint.X.Value - plane.SizeX * 0.5, FirstPoint.Y.Value, FirstPoint.Z.Value);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();

                plane.SizeX = 0.005291667f; ;
                plane.SizeY = 0;
                plane.SizeZ = (float)distZ;
                plane.Translation.Set(FirstPoint.X.Value - HalfX, FirstPoint.Y.Value, FirstPoint.Z.Value - HalfZ);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();

                plane.SizeX = (float)HalfX;
                plane.SizeY = 0;
                plane.SizeZ = 0.005291667f;
                plane.Translation.Set(FirstPoint.X.Value - HalfX - plane.SizeX * 0.5, FirstPoint.Y.Value, FirstPoint.Z.Value - distZ);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);
            }
            else if (DirectionVector.X.Value < 0 && DirectionVector.Z.Value >= 0)
            {
                pointsList.Clear();

                // X decreases while Z increases: X offsets are subtracted and Z offsets are added.
                GeometryPlaneComm PlaneComm = new GeometryPlaneComm(context);
                PlaneObject plane = new PlaneObject();

                plane.SizeX = (float)HalfX;
                plane.SizeY = 0;
                plane.SizeZ = 0.005291667f;
                plane.Translation.Set(FirstPoint.X.Value - plane.SizeX * 0.5, FirstPoint.Y.Value, FirstPoint.Z.Value);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();

                plane.SizeX = 0.005291667f; ;
                plane.SizeY = 0;
                plane.SizeZ = (float)distZ;
                plane.Translation.Set(FirstPoint.X.Value - HalfX, FirstPoint.Y.Value, FirstPoint.Z.Value + HalfZ);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();

                plane.SizeX = (float)HalfX;
                plane.SizeY = 0;
                plane.SizeZ = 0.005291667f;
                plane.Translation.Set(FirstPoint.X.Value - HalfX - plane.SizeX * 0.5, FirstPoint.Y.Value, FirstPoint.Z.Value + distZ);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);
            }
        }

        /// <summary>
        /// Draws an L-shaped path of two segments, for a first endpoint leaving along X and a
        /// second endpoint entered along Z. It runs the full X gap, then the full Z gap at the
        /// second point's X. For example, from (0,0,0) to (3,0,2): X from 0 to 3 near Z=0, then Z
        /// from 0 to 2 at X=3.
        /// </summary>
        public void createLineConZX(Aml.TripletComm FirstPoint, Aml.TripletComm SecondPoint, Aml.TripletComm DirectionVector, IGeometryComm FirstGeom, IGeometryComm SecondGeom)
        {
            double distX = Math.Abs(SecondPoint.X.Value - FirstPoint.X.Value);
            double distZ = Math.Abs(SecondPoint.Z.Value - FirstPoint.Z.Value);

            if (DirectionVector.X.Value >= 0 && DirectionVector.Z.Value >= 0)
            {
                GeometryPlaneComm PlaneComm = new GeometryPlaneComm(context);
                PlaneObject plane = new PlaneObject();
                plane.SizeX = (float)distX;
                plane.SizeY = 0;
                plane.SizeZ = 0.005291667f;
                // Centred half the X gap from the start. In this branch only, the centre is also
                // moved along Z by half the thin width.
                plane.Translation.Set(FirstPoint.X.Value + distX * 0.5, FirstPoint.Y.Value, FirstPoint.Z.Value + plane.SizeZ * 0.5);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                // SizeZ is set to the full Z gap before the centre is computed, so the Z offset
                // below is half the gap. The two half-gap X terms add up to the second point's X.
                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();
                plane.SizeX = 0.005291667f;
                plane.SizeY = 0;
                plane.SizeZ = (float)distZ;
                plane.Translation.Set(FirstPoint.X.Value + distX *0.5 + distX * 0.5, FirstPoint.Y.Value, FirstPoint.Z.Value + plane.SizeZ * 0.5);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);
            }
            else if (DirectionVector.X.Value >= 0 && DirectionVector.Z.Value < 0)
            {
                // Positive X, negative Z: the first leg has no Z offset, and the Z leg is centred
                // below the start.
                GeometryPlaneComm PlaneComm = new GeometryPlaneComm(context);
                PlaneObject plane = new PlaneObject();
                plane.SizeX = (float)distX;
                plane.SizeY = 0;
                plane.SizeZ = 0.005291667f;
                plane.Translation.Set(FirstPoint.X.Value + distX * 0.5, FirstPoint.Y.Value, FirstPoint.Z.Value);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();
                plane.SizeX = 0.005291667f;
                plane.SizeY = 0;
                plane.SizeZ = (float)distZ;
                plane.Translation.Set(FirstPoint.X.Value + distX * 0.5 + distX * 0.5, FirstPoint.Y.Value, FirstPoint.Z.Value - plane.SizeZ * 0.5);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);
            }
            else if (DirectionVector.X.Value < 0 && DirectionVector.Z.Value < 0)
            {
                // Negative X and Z: both legs run toward smaller coordinates, and the Z leg stands
                // at the start's X minus the full X gap.
                GeometryPlaneComm PlaneComm = new GeometryPlaneComm(context);
                PlaneObject plane = new PlaneObject();
                plane.SizeX = (float)distX;
                plane.SizeY = 0;
                plane.SizeZ = 0.005291667f;
                plane.Translation.Set(FirstPoint.X.Value - distX * 0.5, FirstPoint.Y.Value, FirstPoint.Z.Value);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();
                plane.SizeX = 0.005291667f;
                plane.SizeY = 0;
                plane.SizeZ = (float)distZ;
                plane.Translation.Set(FirstPoint.X.Value - distX * 0.5 - distX * 0.5, FirstPoint.Y.Value, FirstPoint.Z.Value - plane.SizeZ * 0.5);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);
            }
            else if (DirectionVector.X.Value < 0 && DirectionVector.Z.Value >= 0)
            {
                // Negative X, positive Z: the X leg runs left, and the Z leg, centred above the
                // start, stands at the start's X minus the X gap.
                GeometryPlaneComm PlaneComm = new GeometryPlaneComm(context);
                PlaneObject plane = new PlaneObject();
                plane.SizeX = (float)distX;
                plane.SizeY = 0;
                plane.SizeZ = 0.005291667f;
                plane.Translation.Set(FirstPoint.X.Value - distX * 0.5, FirstPoint.Y.Value, FirstPoint.Z.Value);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();
                plane.SizeX = 0.005291667f;
                plane.SizeY = 0;
                plane.SizeZ = (float)distZ;
                plane.Translation.Set(FirstPoint.X.Value - distX * 0.5 - distX * 0.5, FirstPoint.Y.Value, FirstPoint.Z.Value + plane.SizeZ * 0.5);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);
            }
        }

        /// <summary>
        /// Draws a three-segment path for two endpoints that both leave along Z. It runs half the Z
        /// gap, then the full X gap, then the other half of the Z gap. For example, from (0,0,0) to
        /// (2,0,4): Z from 0 to 2 at X=0, X from 0 to 2 at Z=2, then Z from 2 to 4 at X=2.
        /// </summary>
        public void createLineConXX(Aml.TripletComm FirstPoint, Aml.TripletComm SecondPoint, Aml.TripletComm DirectionVector, IGeometryComm FirstGeom, IGeometryComm SecondGeom)
        {
            double distX = Math.Abs(SecondPoint.X.Value - FirstPoint.X.Value);
            // In this method distZ already holds half of the Z gap, so every use of it below is a
            // half-gap length or offset.
            double distZ = Math.Abs(SecondPoint.Z.Value - FirstPoint.Z.Value) * 0.5;
            double HalfX = distX * 0.5;

            if (DirectionVector.X.Value >= 0 && DirectionVector.Z.Value >= 0)
            {
                // Positive X and Z. First leg: half the Z gap at the start's X, centred a quarter
                // of the gap along.
                GeometryPlaneComm PlaneComm = new GeometryPlaneComm(context);
                PlaneObject plane = new PlaneObject();
                plane.SizeX = 0.005291667f;
                plane.SizeY = 0;
                plane.SizeZ = (float)distZ;
                plane.Translation.Set(FirstPoint.X.Value, FirstPoint.Y.Value, FirstPoint.Z.Value + plane.SizeZ * 0.5);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                // Crossbar spanning the whole X gap, centred at its midpoint, at the Z halfway
                // between the two points.
                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();
                plane.SizeX = (float)distX;
                plane.SizeY = 0;
                plane.SizeZ = 0.005291667f;
                plane.Translation.Set(FirstPoint.X.Value + HalfX, FirstPoint.Y.Value, FirstPoint.Z.Value + distZ);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                // Final leg at the second point's X, from the halfway Z up by the other half of
                // the gap.
                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();
                plane.SizeX = 0.005291667f;
                plane.SizeY = 0;
                plane.SizeZ = (float)distZ;
                plane.Translation.Set(FirstPoint.X.Value + distX, FirstPoint.Y.Value, FirstPoint.Z.Value + distZ + plane.SizeZ * 0.5);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);
            }
            else if (DirectionVector.X.Value >= 0 && DirectionVector.Z.Value < 0)
            {
                // Positive X, negative Z: both Z legs are centred below their start, and the
                // crossbar sits half the gap below the first point.
                GeometryPlaneComm PlaneComm = new GeometryPlaneComm(context);
                PlaneObject plane = new PlaneObject();
                plane.SizeX = 0.005291667f;
                plane.SizeY = 0;
                plane.SizeZ = (float)distZ;
                plane.Translation.Set(FirstPoint.X.Value, FirstPoint.Y.Value, FirstPoint.Z.Value - plane.SizeZ * 0.5);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();
                plane.SizeX = (float)distX;
                plane.SizeY = 0;
                plane.SizeZ = 0.005291667f;
                plane.Translation.Set(FirstPoint.X.Value + HalfX, FirstPoint.Y.Value, FirstPoint.Z.Value - distZ);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();
                plane.SizeX = 0.005291667f;
                plane.SizeY = 0;
                plane.SizeZ = (float)distZ;
                plane.Translation.Set(FirstPoint.X.Value + distX, FirstPoint.Y.Value, FirstPoint.Z.Value - distZ - plane.SizeZ * 0.5);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);
            }
            else if (DirectionVector.X.Value < 0 && DirectionVector.Z.Value < 0)
            {
                // Negative X and Z: the crossbar is centred left of the start, and the final leg
                // stands at the start's X minus the X gap.
                GeometryPlaneComm PlaneComm = new GeometryPlaneComm(context);
                PlaneObject plane = new PlaneObject();
                plane.SizeX = 0.005291667f;
                plane.SizeY = 0;
                plane.SizeZ = (float)distZ;
                plane.Translation.Set(FirstPoint.X.Value, FirstPoint.Y.Value, FirstPoint.Z.Value - plane.SizeZ * 0.5);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();
                plane.SizeX = (float)distX;
                plane.SizeY = 0;
                plane.SizeZ = 0.005291667f;
                plane.Translation.Set(FirstPoint.X.Value - HalfX, FirstPoint.Y.Value, FirstPoint.Z.Value - distZ);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();
                plane.SizeX = 0.005291667f;
                plane.SizeY = 0;
                plane.SizeZ = (float)distZ;
                plane.Translation.Set(FirstPoint.X.Value - distX, FirstPoint.Y.Value, FirstPoint.Z.Value - distZ - plane.SizeZ * 0.5);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);
            }
            else if (DirectionVector.X.Value < 0 && DirectionVector.Z.Value >= 0)
            {
                // Negative X, positive Z: the Z legs go upward, and the crossbar and final leg are
                // placed to the left.
                GeometryPlaneComm PlaneComm = new GeometryPlaneComm(context);
                PlaneObject plane = new PlaneObject();
                plane.SizeX = 0.005291667f;
                plane.SizeY = 0;
                plane.SizeZ = (float)distZ;
                plane.Translation.Set(FirstPoint.X.Value, FirstPoint.Y.Value, FirstPoint.Z.Value + plane.SizeZ * 0.5);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();
                plane.SizeX = (float)distX;
                plane.SizeY = 0;
                plane.SizeZ = 0.005291667f;
                plane.Translation.Set(FirstPoint.X.Value - HalfX, FirstPoint.Y.Value, FirstPoint.Z.Value + distZ);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();
                plane.SizeX = 0.005291667f;
                plane.SizeY = 0;
                plane.SizeZ = (float)distZ;
                plane.Translation.Set(FirstPoint.X.Value - distX, FirstPoint.Y.Value, FirstPoint.Z.Value + distZ + plane.SizeZ * 0.5);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);
            }
        }

        /// <summary>
        /// Draws an L-shaped path of two segments: the full Z gap at the first point's X, then the
        /// full X gap at the second point's Z. For example, from (0,0,0) to (3,0,2): Z from 0 to 2
        /// at X=0, then X from 0 to 3 at Z=2.
        /// </summary>
        public void createLineConXZ(Aml.TripletComm FirstPoint, Aml.TripletComm SecondPoint, Aml.TripletComm DirectionVector, IGeometryComm FirstGeom, IGeometryComm SecondGeom)
        {
            double distX = Math.Abs(SecondPoint.X.Value - FirstPoint.X.Value);
            double distZ = Math.Abs(SecondPoint.Z.Value - FirstPoint.Z.Value);

            if (DirectionVector.X.Value >= 0 && DirectionVector.Z.Value >= 0)
            {
                // Positive X and Z: the Z leg is centred half the gap above the start, because
                // SizeZ holds the whole gap by then.
                GeometryPlaneComm PlaneComm = new GeometryPlaneComm(context);
                PlaneObject plane = new PlaneObject();
                plane.SizeX = 0.005291667f;
                plane.SizeY = 0;
                plane.SizeZ = (float)distZ;
                plane.Translation.Set(FirstPoint.X.Value, FirstPoint.Y.Value, FirstPoint.Z.Value + plane.SizeZ * 0.5);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                // Crossbar at the far Z, centred half the X gap to the right, so it ends at the
                // second point's X.
                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();
                plane.SizeX = (float)distX;
                plane.SizeY = 0;
                plane.SizeZ = 0.005291667f;
                plane.Translation.Set(FirstPoint.X.Value + distX * 0.5, FirstPoint.Y.Value, FirstPoint.Z.Value + distZ);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);
            }
            else if (DirectionVector.X.Value >= 0 && DirectionVector.Z.Value < 0)
            {
                // Positive X, negative Z: the Z leg is centred half the gap below the start. The
                // crossbar's Z is the start minus two half gaps, which is the full gap below.
                GeometryPlaneComm PlaneComm = new GeometryPlaneComm(context);
                PlaneObject plane = new PlaneObject();
                plane.SizeX = 0.005291667f;
                plane.SizeY = 0;
                plane.SizeZ = (float)distZ;
                plane.Translation.Set(FirstPoint.X.Value, FirstPoint.Y.Value, FirstPoint.Z.Value - distZ * 0.5);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();
                plane.SizeX = (float)distX;
                plane.SizeY = 0;
                plane.SizeZ = 0.005291667f;
                plane.Translation.Set(FirstPoint.X.Value + distX * 0.5, FirstPoint.Y.Value, FirstPoint.Z.Value - distZ * 0.5 - distZ * 0.5);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);
            }
            else if (DirectionVector.X.Value < 0 && DirectionVector.Z.Value < 0)
            {
                // Negative X and Z: same Z placement as the branch above, with the crossbar
                // centred half the X gap to the left.
                GeometryPlaneComm PlaneComm = new GeometryPlaneComm(context);
                PlaneObject plane = new PlaneObject();
                plane.SizeX = 0.005291667f;
                plane.SizeY = 0;
                plane.SizeZ = (float)distZ;
                plane.Translation.Set(FirstPoint.X.Value, FirstPoint.Y.Value, FirstPoint.Z.Value - distZ * 0.5);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();
                plane.SizeX = (float)distX;
                plane.SizeY = 0;
                plane.SizeZ = 0.005291667f;
                plane.Translation.Set(FirstPoint.X.Value - distX * 0.5, FirstPoint.Y.Value, FirstPoint.Z.Value - distZ * 0.5 - distZ * 0.5);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);
            }
            else if (DirectionVector.X.Value < 0 && DirectionVector.Z.Value >= 0)
            {
                // Negative X, positive Z: the Z leg runs upward, and the crossbar sits a full gap
                // above the start and is centred to the left.
                GeometryPlaneComm PlaneComm = new GeometryPlaneComm(context);
                PlaneObject plane = new PlaneObject();
                plane.SizeX = 0.005291667f;
                plane.SizeY = 0;
                plane.SizeZ = (float)distZ;
                plane.Translation.Set(FirstPoint.X.Value, FirstPoint.Y.Value, FirstPoint.Z.Value + plane.SizeZ * 0.5);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);

                PlaneComm = new GeometryPlaneComm(context);
                plane = new PlaneObject();
                plane.SizeX = (float)distX;
                plane.SizeY = 0;
                plane.SizeZ = 0.005291667f;
                plane.Translation.Set(FirstPoint.X.Value - distX * 0.5, FirstPoint.Y.Value, FirstPoint.Z.Value + distZ * 0.5 + distZ * 0.5);

                PlaneComm.CreateObject(plane);
                ((GeometryComm)FirstGeom).AttachedLinesGUID.Add(PlaneComm);
                ((GeometryComm)SecondGeom).AttachedLinesGUID.Add(PlaneComm);
            }
        }
    }
}
