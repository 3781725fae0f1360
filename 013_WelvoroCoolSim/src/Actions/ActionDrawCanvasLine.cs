/*
 * Puts the graphics view into line-connection mode. Running the action turns on the static
 * line-mode flag of GraphicsViewportViewSpec. It then clears the Graphics selection of the current
 * root document and gathers the geometry children of that document's room. The private helpers
 * each work on one geometry: one builds a box centred on its translation, one picks four points on
 * that box, and one places a small sphere at each point through the document's graphics engine.
 */
using Welvoro.Comm;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Graphics.ViewSpecs;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Base;
using Welvoro.Graphics.Interfaces;
using System;
using System.Collections.Generic;


namespace Welvoro.CoolSim.Actions
{
    /// <summary>
    /// Used to update CoolSim Graphics component
    /// </summary>
    public class ActionDrawCanvasLine : ActionGuiCommand
    {
        //private fields
        private GraphicsViewportViewSpec m_graphicsViewport;

        #region cons
        /// <summary>
        /// A constructor
        /// </summary>
        public ActionDrawCanvasLine()
            : base()
        {
            m_commandKey = "LineConnection";
        }
        #endregion

        #region Actions

        /// <summary>
        /// The mandatory override part
        /// </summary>
        /// <param name="caller"></param>
        /// <param name="args"></param>

        protected override void run(ICommBase caller, CommandEventArgs args)
        {
            // The viewport is looked up by name among the context's data items and kept only when
            // it has the expected type.
            object viewport = args.Context.GetDataItem("GraphicsViewPort");
            if (viewport != null && viewport is GraphicsViewportViewSpec)
            {
                m_graphicsViewport = viewport as GraphicsViewportViewSpec;
            }

            m_graphicsViewport = new GraphicsViewportViewSpec();
            // IsLineModeOn is static, so switching it on here applies to every viewport, not only
            // one instance.
            GraphicsViewportViewSpec.IsLineModeOn = true;
            doAction(string.Empty, string.Empty, caller, args);
        }

        /// <summary>
        /// The main implementation to be overrided by derived types
        /// </summary>
        /// <param name="objectId"></param>
        /// <param name="viewSpecId"></param>
        /// <param name="caller"></param>
        /// <param name="args"></param>
        protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
        {
            // clear the current graphics selection
            var doc = this.CurrentContext.CurrentRootDocument;
            doc.GetSelections("Graphics", CurrentContext);
            
            // Clears every item from the root document's Graphics selection before line drawing
            // begins.
            doc.RemoveSelections("Graphics", CurrentContext);

            // Assumes the application is a CoolSimApplication and its root document a CoolSimDoc;
            // otherwise the casts throw.
            var geoms = ((CoolSimDoc)((CoolSimApplication)args.Context.CurrentApplication).CurrentContext.CurrentRootDocument).GetRoom().GetAllGeometryChildren(args.Context);
            var clickedPoint = new TripletComm();
        }

        #endregion


        #region selection

        public void GraphicsEngine_ObjectSelected(string id)
        {
            var graphics = (this.CurrentContext.CurrentApplication as IContainerComm)["GraphicsEngine"] as GraphicsComm;
        }

        #region private helper methods

        private TripletComm getMiddlePoint(TripletComm clickedPt, IGeometryComm geom, List<DoubleTriple> midPts, ICommContext context)
        {

            clickedPt = new TripletComm();
            double a = 0, b = 0, c = 0;
            foreach (var pt in midPts)
            {
                var dx = clickedPt.X.Value - pt.X;
                var dy = clickedPt.Y.Value - pt.Y;
                var dz = clickedPt.Z.Value - pt.Y;

                if (dx < pt.X)
                    a = pt.X;
                if (dy < pt.Y)
                    b = pt.Y;
                if (dz < pt.Z)
                    c = pt.Z;

                clickedPt.X.Value = a;
                clickedPt.Y.Value = b;
                clickedPt.Z.Value = c;

            }

            return clickedPt;

        }

       
        /// <summary>
        /// Dummy draw
        /// </summary>
        /// <param name="doc"></param>
        /// <param name="midPts"></param>
        private void drawMidPoints(CoolSimDoc doc, List<DoubleTriple> midPts)
        {
            // A single sphere is built once and moved to each point in turn. Each CreateObject
            // call gets a fresh GUID string as its id.
            var sphere = new SphereObject();
            sphere.Radius = 0.0508;
            sphere.Color = new Welvoro.Graphics.Base.Color(1.0, 0.0, 1.0, 0.7);
            sphere.Selectable = true;
            foreach (var pt in midPts)
            {
                sphere.Translation.Set(pt.X, pt.Y, pt.Z);
                var objId = Guid.NewGuid().ToString();
                doc.GraphicsEngine.CreateObject(objId, sphere);
            }
        }

        /// <summary>
        /// Returns four points in a fixed order: two offset from the box's first corner and two
        /// from its second, each shifted by half of one size component. Example: size (2, 4, 6)
        /// with first corner (0, 0, 0) gives (1, 4, 0), then (0, 4, 3).
        /// </summary>
        private List<DoubleTriple> computeMidPoints(IGeometryComm geom, CBTuple<DoubleTriple> bBox)
        {
            var midPts = new List<DoubleTriple>();
            var maxPt = new DoubleTriple() { X = bBox.First.X + geom.Size.X.Value * 0.5, Y = bBox.First.Y + geom.Size.Y.Value, Z = bBox.First.Z };
            var xAxis = new DoubleTriple() { X = bBox.First.X, Y = bBox.First.Y + geom.Size.Y.Value, Z = bBox.First.Z + geom.Size.Z.Value * 0.5 };
            // With second corner (2, 4, 6) and the same size (2, 4, 6), the third point is (2, 4,
            // 3) and the fourth is (1, 4, 6).
            var minPt = new DoubleTriple() { X = bBox.Second.X, Y = bBox.Second.Y, Z = bBox.Second.Z - geom.Size.Z.Value * 0.5 };
            var invxAxis = new DoubleTriple() { X = bBox.Second.X - geom.Size.X.Value * 0.5, Y = bBox.Second.Y, Z = bBox.Second.Z };

            midPts.Add(maxPt);
            midPts.Add(xAxis);
            midPts.Add(minPt);
            midPts.Add(invxAxis);

            return midPts;
        }

        /// <summary>
        /// Spans half the size on each side of the translation. Example: translation (10, 0, 0)
        /// with size (2, 4, 6) gives corner components 9, -2, -3 and 11, 2, 3.
        /// </summary>
        private CBTuple<DoubleTriple> computeBoundingBox(IGeometryComm geom)
        {
            CBTuple<DoubleTriple> bBox = default(CBTuple<DoubleTriple>);

            var size = default(DoubleTriple);
            size.X = geom.Size.X.Value * 0.5;
            size.Y = geom.Size.Y.Value * 0.5;
            size.Z = geom.Size.Z.Value * 0.5;

            var orig = default(DoubleTriple);
            orig.First = geom.Transform.Translation.X.Value - size.X;
            orig.Second = geom.Transform.Translation.Y.Value - size.Y;
            orig.Third = geom.Transform.Translation.Z.Value - size.Z;

            var end = default(DoubleTriple);
            end.First = geom.Transform.Translation.X.Value + size.X;
            end.Second = geom.Transform.Translation.Y.Value + size.Y;
            end.Third = geom.Transform.Translation.Z.Value + size.Z;

            bBox.First = orig;
            bBox.Second = end;

            return bBox;
        }

        #endregion

        #endregion
    }
}
