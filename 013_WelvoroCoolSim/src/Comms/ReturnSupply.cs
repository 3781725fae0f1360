/*
 * Models a supply or return opening as a geometry brick that carries a normal and a boundary
 * offset as child fields, and passes its in-face position up to the owning PDU or Crac.
 * UpdateTranslationFromBoundaryOffsets chooses the two size and offset axes that lie across the
 * face the normal points out of. Depending on whether the parent container is named "Returns" or
 * "Supplies", it then calls the grandparent's SetReturnPosition or SetSupplyPosition, passing this
 * brick's index in that container. The graphics hooks are empty, so the brick draws nothing
 * itself. HasSize reports whether at least two dimensions are non-zero.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Utils;
using Welvoro.Graphics.Interfaces;
using Welvoro.Graphics.Base;
using Welvoro.Comm.Graphics.Geometry;

namespace Welvoro.CoolSim.Comms
{
    public class ReturnSupply : Welvoro.Comm.Graphics.Geometry.GeometryBrickComm
    {
        /// <summary>
        /// Reports false whatever is assigned, because the setter discards the value.
        /// </summary>
        public override bool CanAddToLibrary
        {
            get { return false; }
            set { }//do nothing
        }

        public virtual NormalVectorComm Normal
        {
            // Casts the child stored under "Normal" by the constructor, so the key here must match
            // the one used there; the same holds for "Boundary Offset" below.
            get { return (NormalVectorComm)this["Normal"]; }
        }

        public virtual TripletComm BoundaryOffset
        {
            get { return (TripletComm)this["Boundary Offset"]; }
        }

        public ReturnSupply()
            : base()
        {
            NormalVectorComm normal = new NormalVectorComm();
            this.Add("Normal", normal);

            TripletComm boundary_offset = new TripletComm();
            this.Add("Boundary Offset", boundary_offset);

            // Hidden and unselectable in the viewer, matching the empty graphics overrides further
            // down.
            this.CanBeSelectedInViewer = false;
            this.ContainerNotStoredInDB = false;
            this.IsGeometryVisible = false;

            // Comma-separated list in the same dotted Name.Axis form as the colour entries added
            // in getNonDatabaseFields, covering all three axes of size, normal and offset.
            DatabaseOnlyFields = "Size.X,Size.Y,Size.Z,Normal.X,Normal.Y,Normal.Z,Boundary Offset.X,Boundary Offset.Y,Boundary Offset.Z";
        }

        protected override List<string> getNonDatabaseFields()
        {
            // Appends the eight colour channels of Color and LineColor to whatever the base
            // already excludes.
            List<string> fields = base.getNonDatabaseFields();
            fields.Add("Color.A");
            fields.Add("Color.G");
            fields.Add("Color.R");
            fields.Add("Color.B");
            fields.Add("LineColor.A");
            fields.Add("LineColor.G");
            fields.Add("LineColor.R");
            fields.Add("LineColor.B");

            return fields;
        }

        [LaunchableMethodAttribute("CRAC")]
        public virtual void UpdateTranslationFromBoundaryOffsets(ICommContext context)
        {
            // Runs only when the brick sits in a SupplyReturnContainer whose parent is a PDU. In
            // any other placement this block does nothing, and the Crac block below repeats the
            // same mapping.
            if (this.Parent is SupplyReturnContainer && this.Parent.Parent is PDU)
            {
                double tXBrick = 0f;
                double tYBrick = 0f;
                double yOffset = 0f;
                double zOffset = 0f;

                double xNormal = Normal.X.Value;
                double yNormal = Normal.Y.Value;
                double zNormal = Normal.Z.Value;

                // An axis counts as the normal when its absolute component is close to 1, checked
                // in X, Y, Z order, so a normal of (0,-1,0) selects the Y branch. If no component
                // is close to 1, for example with a tilted normal, all four values stay 0 and the
                // position call still runs with zeros.
                bool IsXNormal = NumericUtilities.CompareIsClose(Math.Abs(xNormal), 1.0f);
                bool IsYNormal = NumericUtilities.CompareIsClose(Math.Abs(yNormal), 1.0f);
                bool IsZNormal = NumericUtilities.CompareIsClose(Math.Abs(zNormal), 1.0f);

                // For an X normal, offsets come from Y and Z and sizes from Size.Y and Size.Z.
                // With normal (1,0,0), offset (5,2,3) and size (0,4,6), this gives yOffset 2,
                // zOffset 3, tXBrick 4 and tYBrick 6.
                if (IsXNormal)
                {
                    yOffset = BoundaryOffset.Y.Value;
                    zOffset = BoundaryOffset.Z.Value;
                    tXBrick = Size.Y.Value;
                    tYBrick = Size.Z.Value;
                }
                else if (IsYNormal)
                {
                    yOffset = BoundaryOffset.X.Value;
                    zOffset = BoundaryOffset.Z.Value;
                    tXBrick = Size.X.Value;
                    tYBrick = Size.Z.Value;
                }
                else if (IsZNormal)
                {
                    yOffset = BoundaryOffset.X.Value;
                    zOffset = BoundaryOffset.Y.Value;
                    tXBrick = Size.X.Value;
                    tYBrick = Size.Y.Value;
                }

                // The container's name selects return or supply, and GetIndexInParent identifies
                // which one. Any other name computes the values but calls nothing.
                if (this.Parent.Name == "Returns")
                {
                    ((PDU)Parent.Parent).SetReturnPosition(GetIndexInParent(), yOffset, zOffset, tXBrick, tYBrick, context);
                }
                else if (this.Parent.Name == "Supplies")
                {
                    ((PDU)Parent.Parent).SetSupplyPosition(GetIndexInParent(), yOffset, zOffset, tXBrick, tYBrick, context);
                }
            }

            // Same axis mapping as the PDU case, applied when the grandparent is a Crac.
            if (this.Parent is SupplyReturnContainer && this.Parent.Parent is Crac)
            {
                double tXBrick = 0f;
                double tYBrick = 0f;
                double yOffset = 0f;
                double zOffset = 0f;

                double xNormal = Normal.X.Value;
                double yNormal = Normal.Y.Value;
                double zNormal = Normal.Z.Value;

                bool IsXNormal = NumericUtilities.CompareIsClose(Math.Abs(xNormal), 1.0f);
                bool IsYNormal = NumericUtilities.CompareIsClose(Math.Abs(yNormal), 1.0f);
                bool IsZNormal = NumericUtilities.CompareIsClose(Math.Abs(zNormal), 1.0f);

                if (IsXNormal)
                {
                    yOffset = BoundaryOffset.Y.Value;
                    zOffset = BoundaryOffset.Z.Value;
                    tXBrick = Size.Y.Value;
                    tYBrick = Size.Z.Value;
                }
                else if (IsYNormal)
                {
                    yOffset = BoundaryOffset.X.Value;
                    zOffset = BoundaryOffset.Z.Value;
                    tXBrick = Size.X.Value;
                    tYBrick = Size.Z.Value;
                }
                else if (IsZNormal)
                {
                    yOffset = BoundaryOffset.X.Value;
                    zOffset = BoundaryOffset.Y.Value;
                    tXBrick = Size.X.Value;
                    tYBrick = Size.Y.Value;
                }

                if (this.Parent.Name == "Returns")
                {
                    ((Crac)Parent.Parent).SetReturnPosition(GetIndexInParent(), yOffset, zOffset, tXBrick, tYBrick, context);
                }
                else if (this.Parent.Name == "Supplies")
                {
                    ((Crac)Parent.Parent).SetSupplyPosition(GetIndexInParent(), yOffset, zOffset, tXBrick, tYBrick, context);
                }
            }

        }

        [LaunchableMethodAttribute("CRAC")]
        public virtual bool HasSize(ICommContext context)
        {
            // Each dimension counts as present when it is not close to zero under GeometryComm's
            // tolerance.
            bool xExists = !GeometryComm.compareIsClose(Size.X.Value, 0.0);
            bool yExists = !GeometryComm.compareIsClose(Size.Y.Value, 0.0);
            bool zExists = !GeometryComm.compareIsClose(Size.Z.Value, 0.0);

            int count = xExists ? 1 : 0;
            count = yExists ? count + 1 : count;
            count = zExists ? count + 1 : count;

            // True needs at least two present dimensions, so a flat 0×4×6 opening passes while
            // 0×0×6 fails.
            return (count > 1);
        }


        protected override void closeOut(ICommContext context)
        {
            base.closeOut(context);
        }

        /// <summary>
        /// Left empty, and CreateObject and RefreshObject are empty as well, so this brick never
        /// supplies geometry to the engine.
        /// </summary>
        protected override void updateEngine(IGraphicsEngine engine, ICommContext context)
        {
            //do nothing
        }

        public override void CreateObject(GraphicsObject go, bool set_as_parent)
        {
            // do nothing since not graphical object
        }

        public override void RefreshObject(ICommContext context)
        {
            // do nothing since not graphical object
        }
        public override string GetDebugTreeDisplay(Dictionary<string, object> data, ICommContext context)
        {
            // One-line summary for the debug tree giving the name, normal, offset, size and the
            // transform's translation.
            return (Name + ": Norm: " + Normal.ShortString + "; Off: " + BoundaryOffset.DisplayValue + "; Size: " + Size.DisplayValue + " Trx: " + Transform.Translation.DisplayValue);
        }

    }
}
