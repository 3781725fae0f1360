/*
 * Places supply openings on one face of the CRAC unit, chosen by the normal that GetSupplyNormal
 * returns. GetAvailableSupplySize blanks the quantity strings on each supply's normal and returns
 * the two face dimensions that lie across that normal. RebuildSupplies walks the supplies from
 * last to first. It clamps each opening so that offset plus size stays within those face
 * dimensions, writes it back through SetSupplyPosition, and removes supplies that have no position
 * data. The SetSupplyPosition overloads all end in the unit-aware version, which grows the supply
 * list as needed and sets size, boundary offset and a translation measured from the unit's center.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Comms {
    public partial class Crac : GeometryBrickComm {
        #region Helper Methods

        [LaunchableMethod("CRAC Supply")]
        public virtual CBPair<double, double> GetAvailableSupplySize(ICommContext context) {
            double first, second, third;
            // Blanks the Quantity string on every supply's normal and on its X, Y and Z components
            // before the normal is read.
            foreach (ReturnSupply item in (DocumentComm)this.Supplies) {
                item.Normal.Quantity = "";
                item.Normal.X.Quantity = "";
                item.Normal.Y.Quantity = "";
                item.Normal.Z.Quantity = "";
            }
            CBTriple<double> normalXYZ = GetSupplyNormal(context);
            first = normalXYZ.First;
            second = normalXYZ.Second;
            third = normalXYZ.Third;
            // Only the absolute value is compared, so a normal of (0, -1, 0) takes the second
            // branch and returns (Size.X, Size.Z), the same as (0, 1, 0). A normal with no
            // component close to ±1 falls through to (0, 0).
            if (GeometryComm.compareIsClose(Math.Abs(first), 1.0))
                return new CBPair<double, double>(this.Size.Y.Value, this.Size.Z.Value);
            else if (GeometryComm.compareIsClose(Math.Abs(second), 1.0))
                return new CBPair<double, double>(this.Size.X.Value, this.Size.Z.Value);
            else if (GeometryComm.compareIsClose(Math.Abs(third), 1.0))
                return new CBPair<double, double>(this.Size.X.Value, this.Size.Y.Value);
            else return new CBPair<double, double>(0.0, 0.0);
        }
        #endregion

        #region Supply Methods

        [LaunchableMethod("CRAC Supply")]
        public virtual void RebuildSupplies(ICommContext context) {
            IApplicationComm currentApplication = context.CurrentApplication;
            // In debug mode the clamping and rewrite below are skipped, but each kept supply still
            // gets its translation updated and empty ones are still removed.
            bool isDebugMode = currentApplication.IsRunningInDebugMode(context);
            // First is the face extent that pairs with x and sx, and Second is the one that pairs
            // with z and sz, matching the order GetAvailableSupplySize returns them.
            CBPair<double, double> sizeXYZ = this.GetAvailableSupplySize(context);
            // Going from last to first means that removing a supply, if it shortens the list, does
            // not shift the indices still to be visited.
            for (int supply = this.Supplies.Count - 1; supply >= 0; --supply) {
                // Indices 0 to 3 are read as x, z, sx and sz, the order SetSupplyPosition takes
                // them. An empty list marks the supply for removal.
                List<double> supplyPositionSizeAngle = this.GetSupplyPosition(supply, context);
                if (supplyPositionSizeAngle.Count > 0) {
                    if (!isDebugMode) {
                        List<double> supplyPos = new List<double>(supplyPositionSizeAngle);
                        // Only the size is trimmed and the offset is kept. For example, with a
                        // face width of 1.0, x = 0.8 and sx = 0.5, the sum 1.3 exceeds 1.0, so sx
                        // becomes 0.2.
                        if (supplyPositionSizeAngle[0] + supplyPositionSizeAngle[2] > sizeXYZ.First || supplyPositionSizeAngle[1] + supplyPositionSizeAngle[3] > sizeXYZ.Second) {
                            if (supplyPositionSizeAngle[0] + supplyPositionSizeAngle[2] > sizeXYZ.First)
                                supplyPos[2] = sizeXYZ.First - supplyPositionSizeAngle[0];
                            if (supplyPositionSizeAngle[1] + supplyPositionSizeAngle[3] > sizeXYZ.Second)
                                supplyPos[3] = sizeXYZ.Second - supplyPositionSizeAngle[1];
                            this.SetSupplyPosition(supply, supplyPos[0], supplyPos[1], supplyPos[2], supplyPos[3], context);
                        } else
                            this.SetSupplyPosition(supply, supplyPos[0], supplyPos[1], supplyPos[2], supplyPos[3], context);
                    }
                    ((ReturnSupply)this.Supplies[supply]).UpdateTranslationFromBoundaryOffsets(context);
                } else
                    this.Supplies[supply].RemoveFromParent();
            }
        }

        [LaunchableMethod("CRAC Supply")]
        public virtual void SetSupplyPosition(int supply, double x, double z, double sx, double sz, ICommContext context) {
            // Forwards with an angle of 0.0.
            this.SetSupplyPosition(supply, x, z, sx, sz, 0.0, context);
        }

        [LaunchableMethod("CRAC Supply")]
        public virtual void SetSupplyPosition(int supply, double x, double z, double sx, double sz, double angle, ICommContext context) {
            // Empty unit strings make the full overload leave every PreferredUnits value as it is.
            this.SetSupplyPosition(supply, x, "", z, "", sx, "", sz, "", 0.0, context);
        }

        [LaunchableMethod("CRAC Supply")]
        public virtual void SetSupplyPosition(int supply, double x, string ux, double z, string uz, double sx, string usx, double sz, string usz, double angle, ICommContext context) {
            double normalX, normalY, normalZ;
            CBTriple<double> normalXYZ = this.GetSupplyNormal(context);
            // Pads the list with default supplies up to the requested index, so supply = 3 with
            // one existing entry adds three. Each new entry gets the current normal.
            while (this.Supplies.Count <= supply) {
                this.Supplies.AddDefaultObject(context);
                ReturnSupply addedSupply = (ReturnSupply)this.Supplies[this.Supplies.Count - 1];
                addedSupply.Normal.X.Value = normalXYZ.First;
                addedSupply.Normal.Y.Value = normalXYZ.Second;
                addedSupply.Normal.Z.Value = normalXYZ.Third;
            }
            ReturnSupply supplyOpening = (ReturnSupply)this.Supplies[supply];
            supplyOpening.Description = String.Format("SetSupPos: x={0}, z={1}, sx={2}, sz={3}", x, z, sx, sz);
            double sizeX = this.Size.X.Value;
            double sizeY = this.Size.Y.Value;
            double sizeZ = this.Size.Z.Value;
            double translationX = this.Transform.Translation.X.Value;
            double translationY = this.Transform.Translation.Y.Value;
            double translationZ = this.Transform.Translation.Z.Value;
            normalX = normalXYZ.First;
            normalY = normalXYZ.Second;
            normalZ = normalXYZ.Third;
            // Picks the face by which normal component is within tolerance of ±1. The Neg flags
            // below then decide which side of the unit's center the face lies on.
            bool IsNormalX = NumericUtilities.CompareIsClose(Math.Abs(normalX), 1.0);
            bool IsNormalY = NumericUtilities.CompareIsClose(Math.Abs(normalY), 1.0);
            bool IsNormalZ = NumericUtilities.CompareIsClose(Math.Abs(normalZ), 1.0);
            bool IsNormalXPos = NumericUtilities.CompareIsClose(normalX, 0.0);
            bool IsNormalYPos = NumericUtilities.CompareIsClose(normalY, 0.0);
            bool IsNormalZPos = NumericUtilities.CompareIsClose(normalZ, 0.0);
            bool IsNormalXNeg = NumericUtilities.CompareIsClose(normalX, -1.0);
            bool IsNormalYNeg = NumericUtilities.CompareIsClose(normalY, -1.0);
            bool IsNormalZNeg = NumericUtilities.CompareIsClose(normalZ, -1.0);
            supplyOpening.Normal.X.Value = normalXYZ.First;
            supplyOpening.Normal.Y.Value = normalXYZ.Second;
            supplyOpening.Normal.Z.Value = normalXYZ.Third;
            // For an X normal the opening is flat in X and spans Y and Z. The translation is the
            // opening's center relative to the unit's center. For example, with sizeY = 2, sx =
            // 0.5 and x = 0.25, Y = -1 + 0.25 + 0.25 = -0.5, so the opening spans -0.75 to -0.25.
            if (IsNormalX) {
                supplyOpening.Size.X.Value = 0.0;
                supplyOpening.Size.Y.Value = sx;
                if (!String.IsNullOrEmpty(usx)) supplyOpening.Size.Y.PreferredUnits = usx;
                supplyOpening.Size.Z.Value = sz;
                if (!String.IsNullOrEmpty(usz)) supplyOpening.Size.Z.PreferredUnits = usz;
                supplyOpening.BoundaryOffset.X.Value = 0.0;
                supplyOpening.BoundaryOffset.Y.Value = x;
                if (!String.IsNullOrEmpty(ux)) supplyOpening.BoundaryOffset.Y.PreferredUnits = ux;
                supplyOpening.BoundaryOffset.Z.Value = z;
                if (!String.IsNullOrEmpty(uz)) supplyOpening.BoundaryOffset.Z.PreferredUnits = uz;
                // Puts the opening on the -X or +X face at half the unit's depth.
                supplyOpening.Transform.Translation.X.Value = IsNormalXNeg ? (0.0 - sizeX) * 0.5 : sizeX * 0.5;
                supplyOpening.Transform.Translation.Y.Value = (0.0 - sizeY) * 0.5 + sx * 0.5 + x;
                supplyOpening.Transform.Translation.Z.Value = (0.0 - sizeZ) * 0.5 + sz * 0.5 + z;
            } else if (IsNormalY) {
                supplyOpening.Size.X.Value = sx;
                if (!String.IsNullOrEmpty(usx)) supplyOpening.Size.X.PreferredUnits = usx;
                supplyOpening.Size.Y.Value = 0.0;
                supplyOpening.Size.Z.Value = sz;
                if (!String.IsNullOrEmpty(usz)) supplyOpening.Size.Z.PreferredUnits = usz;
                supplyOpening.BoundaryOffset.X.Value = x;
                if (!String.IsNullOrEmpty(ux)) supplyOpening.BoundaryOffset.X.PreferredUnits = ux;
                supplyOpening.BoundaryOffset.Y.Value = 0.0;
                supplyOpening.BoundaryOffset.Z.Value = z;
                if (!String.IsNullOrEmpty(uz)) supplyOpening.BoundaryOffset.Z.PreferredUnits = uz;

                supplyOpening.Transform.Translation.X.Value = x - sizeX * 0.5 + sx * 0.5;
                supplyOpening.Transform.Translation.Y.Value = IsNormalYNeg ? (0.0 - sizeY) * 0.5 : sizeY * 0.5;
                supplyOpening.Transform.Translation.Z.Value = (0.0 - sizeZ) * 0.5 + sz * 0.5 + z;
            } else if (IsNormalZ) {
                supplyOpening.Size.X.Value = sx;
                if (!String.IsNullOrEmpty(usx)) supplyOpening.Size.X.PreferredUnits = usx;
                supplyOpening.Size.Y.Value = sz;
                if (!String.IsNullOrEmpty(usz)) supplyOpening.Size.Y.PreferredUnits = usz;
                supplyOpening.Size.Z.Value = 0.0;
                supplyOpening.BoundaryOffset.X.Value = x;
                if (!String.IsNullOrEmpty(ux)) supplyOpening.BoundaryOffset.X.PreferredUnits = ux;
                supplyOpening.BoundaryOffset.Y.Value = z;
                if (!String.IsNullOrEmpty(uz)) supplyOpening.BoundaryOffset.Y.PreferredUnits = uz;
                supplyOpening.BoundaryOffset.Z.Value = 0.0;
                // Each of the three Flow branches sets X and Y as minus half the unit size, plus
                // half the opening size, plus the offset. Z goes to plus or minus half of sizeZ
                // depending on the normal's sign.
                if (this.Flow ==  FlowType.Upflow) {
                    supplyOpening.Transform.Translation.X.Value = (0.0 - sizeX) * 0.5 + sx * 0.5 + x;
                    supplyOpening.Transform.Translation.Y.Value = (0.0 - sizeY) * 0.5 + sz * 0.5 + z;
                    supplyOpening.Transform.Translation.Z.Value = IsNormalZNeg ? (0.0 - sizeZ) * 0.5 : sizeZ * 0.5;
                } else if (this.Flow == FlowType.Frontflow) {
                    supplyOpening.Transform.Translation.X.Value = IsNormalZNeg ? (0.0 - sizeX) * 0.5 + sx * 0.5 + x : (0.0 - sizeX) * 0.5 + sx * 0.5 + x;
                    supplyOpening.Transform.Translation.Y.Value = IsNormalZNeg ? (0.0 - sizeY) * 0.5 + sz * 0.5 + z : (0.0 - sizeY) * 0.5 + sz * 0.5 + z;
                    supplyOpening.Transform.Translation.Z.Value = IsNormalZNeg ? (0.0 - sizeZ) * 0.5 : sizeZ * 0.5;
                } else {
                    supplyOpening.Transform.Translation.X.Value = (0.0 - sizeX) * 0.5 + sx * 0.5 + x;
                    supplyOpening.Transform.Translation.Y.Value = (0.0 - sizeY) * 0.5 + sz * 0.5 + z;
                    supplyOpening.Transform.Translation.Z.Value = IsNormalZNeg ? (0.0 - sizeZ) * 0.5 : sizeZ * 0.5;
                }
            } else {
                // Reached when no normal component is close to ±1. The normal written above stays
                // on the opening, but its size, offset and translation are not changed. An error
                // naming the unit and its flow settings is added to the application's message
                // library.
                Welvoro.Comm.Extensions.MessageLibrary messageLibrary = context.CurrentApplication.GetMessageLibrary();
                string description = String.Format("Name = {3}, Flow = {0}, Flow_1 = {1}, Flow_2 = {2} ", Flow.ToString(), FlowDirection.ToString(), FrontFlowDirection.ToString(), Name);
                messageLibrary.AddError("Invalid normal for CRAC Supply", description, context);
            }
        }
        #endregion
    }
}
