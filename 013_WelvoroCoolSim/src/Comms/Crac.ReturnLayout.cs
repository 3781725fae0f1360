/*
 * Manages the rectangular return and supply openings on one face of a CRAC unit: it grows or
 * shrinks their lists, spaces new ones evenly across the face, and converts between a flat face
 * layout (two offsets and two sizes) and each ReturnSupply item's 3D size, boundary offset and
 * translation. The face comes from a flow normal that GetReturnNormal and GetSupplyNormal build
 * from Flow, FlowDirection or FrontFlowDirection and ReversedFlow. Every layout method then picks
 * the axis whose normal component is close to ±1. GetAvailableReturnSize gives the face extent,
 * AutoDistributeReturns and RebuildReturns write through SetReturnPosition, and GetReturnPosition
 * reads a layout back in the same four-value order. Zero face sizes and normals that are not
 * axis-aligned are reported to the application's message library.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui;
using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.CoolSim.Comms;
using System;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Containers;
using System.Runtime.Remoting.Contexts;
using System.Security.Cryptography;
using Welvoro.Comm.Utils;
using Welvoro.Comm.AtomLists;
using System.Windows.Controls;
using Welvoro.RSFLib;
using Welvoro.Comm.Context;

namespace Welvoro.CoolSim.Comms
{
    public partial class Crac : GeometryBrickComm
    {
        // Methods
        /// <summary>
        /// Automatically update the returns that it holds
        /// </summary>
        /// <param name="numReturns"></param>
        /// <param name="context"></param>
        [LaunchableMethod("CRAC Return")]
        public virtual void AutoUpdateReturns(int numReturns, ICommContext context)
        {
            // Greater than, need more
            if (numReturns > Returns.Count)
            {
                // Add
                while (numReturns > Returns.Count)
                {
                    // Adds one default return per pass until the count equals numReturns; when the
                    // count already matches, neither branch runs and the list is unchanged.
                    Returns.AddDefaultObject(context);
                }
            }
            // Less than, need less
            else if (numReturns < Returns.Count)
            {
                // Remove item
                while (numReturns < Returns.Count)
                {
                    // Trims from the end, so the returns that remain keep their indices and
                    // layouts.
                    Returns.Remove(Returns[Returns.Count - 1]);
                }
            }
        }

        /// <summary>
        /// Automatically update the supplieses that it holds
        /// </summary>
        /// <param name="numSupplies"></param>
        /// <param name="context"></param>
        [LaunchableMethod("CRAC Return")]
        public virtual void AutoUpdateSupplies(int numSupplies, ICommContext context)
        {
            // Less than, need less
            if (numSupplies < Supplies.Count)
            {
                // Same trimming as for returns, checked in the opposite order; equal counts leave
                // the supplies untouched.
                while (numSupplies < Supplies.Count)
                {
                    Supplies.Remove(Supplies[Supplies.Count - 1]);
                }
            }
            // Greater than, need more
            else if (numSupplies > Supplies.Count)
            {
                // Add
                while (numSupplies > Supplies.Count)
                {
                    // Appends default supplies one at a time until Supplies.Count reaches
                    // numSupplies.
                    Supplies.AddDefaultObject(context);
                }
            }
        }

        /// <summary>
        /// Distribute returns that will fit through the existing size and start point
        /// </summary>
        /// <param name="numReturns"></param>
        /// <param name="context"></param>
        [LaunchableMethod("CRAC Return")]
        public virtual void AutoDistributeReturns(int numReturns, ICommContext context)
        {
            // Starts from an empty list; the SetReturnPosition calls below recreate the returns by
            // index, because that method pads the list up to the index it is given.
            Returns.ClearAll();
            // Zero or negative requests are treated as one return, which also keeps the divisions
            // below from dividing by zero.
            if(numReturns <= 0) { numReturns = 1; }
            // Get available space
            CBPair<double, double> availSpace = GetAvailableReturnSize(context);
            // The spacing is used as a margin at the start of both in-plane axes and as the gap
            // between neighbouring returns along the longer axis.
            var spacing = this.AutodistributeSpacing.Value;
            // Example: a face of 2.0 by 1.0 with spacing 0.1 gives 1.9 by 0.9 here, before the
            // gaps between returns are taken off.
            var availableLessBuff = new CBPair<double, double>(availSpace.First - spacing, availSpace.Second - spacing);
            // Set starting offsets
            var offX = spacing;
            // Both offsets start one spacing in from the face's origin corner.
            var offY = spacing;
            // Flow direction
            bool xIsLonger = availSpace.First > availSpace.Second;
            // Returns are laid out along the longer axis. Equal sides count as not longer, so a
            // square face stacks them along the second axis. One spacing per return is taken off
            // that axis: for 3 returns, 1.9 becomes 1.6.
            availableLessBuff.First -= spacing * (xIsLonger ? numReturns : 0);
            availableLessBuff.Second -= spacing * (!xIsLonger ? numReturns : 0);
            // Calc single sixe
            var singSizeX = xIsLonger ? availableLessBuff.First / numReturns : 0;
            // The cross axis gets 0 here and is filled by the full reduced extent below; in the
            // example each return is 1.6 / 3 ≈ 0.533 wide.
            var singSizeY = xIsLonger ? 0 : availableLessBuff.Second / numReturns;
            // Increment
            CBPair<double,double> increment = new CBPair<double, double>(singSizeX + (xIsLonger ? spacing : 0),
                singSizeY + (xIsLonger ? 0 : spacing));
            // Set new available size
            var sizeWithBuff = new CBPair<double, double>(singSizeX == 0 ? availableLessBuff.First : singSizeX,
                singSizeY == 0 ? availableLessBuff.Second : singSizeY);
            // Set initial position
            for (var s = 0; s < numReturns; s++)
            {
                // Example positions along X are 0.1, 0.733 and 1.367, so the last return ends at
                // 1.9, leaving one spacing before the 2.0 edge. On the short axis each runs from
                // 0.1 to 1.0.
                SetReturnPosition(s, offX, offY, sizeWithBuff.First, sizeWithBuff.Second, context);
                offX += increment.First;
                offY += increment.Second;
                UpdateReturnTranslation(s, context);
            }
        }

        /// <summary>
        /// Wraps the return normal from GetReturnNormal into a NormalVectorComm so it can be
        /// returned as a comm object.
        /// </summary>
        [LaunchableMethod("CRAC Return")]
        public virtual Welvoro.Comm.AtomLists.NormalVectorComm GetReturnNormalVectorComm(ICommContext context)
        {
            var nr = GetReturnNormal(context);
            return new Welvoro.Comm.AtomLists.NormalVectorComm(nr.First, nr.Second, nr.Third);
        }

        /// <summary>
        /// Same wrapping as for returns, using the supply normal.
        /// </summary>
        [LaunchableMethod("CRAC Supply")]
        public virtual Welvoro.Comm.AtomLists.NormalVectorComm GetSupplyNormalVectorComm(ICommContext context)
        {
            var ns = GetSupplyNormal(context);
            return new Welvoro.Comm.AtomLists.NormalVectorComm(ns.First, ns.Second, ns.Third);
        }

        /// <summary>
        /// Downflow and Upflow units take the supply normal from FlowDirection; every other flow
        /// type uses FrontFlowDirection.
        /// </summary>
        [LaunchableMethod("CRAC Supply")]
        public virtual CBTriple<double> GetSupplyNormal(ICommContext context)
        {
            CBTriple<double> normal = new CBTriple<double>();
            if(Flow == FlowType.Downflow)
            {
                normal.First = this.FlowDirection.X.Value;
                normal.Second = this.FlowDirection.Y.Value;
                normal.Third = this.FlowDirection.Z.Value;
            }
            else if(Flow == FlowType.Upflow)
            {
                normal.First = this.FlowDirection.X.Value;
                normal.Second = this.FlowDirection.Y.Value;
                normal.Third = this.FlowDirection.Z.Value;
            }
            else
            {
                normal.First = this.FrontFlowDirection.X.Value;
                normal.Second = this.FrontFlowDirection.Y.Value;
                normal.Third = this.FrontFlowDirection.Z.Value;
            }
            // ReversedFlow flips all three components; it is applied after the flow-type choice,
            // so it affects every flow type.
            if(this.ReversedFlow.Value)
            {
                normal.First *= -1;
                normal.Second *= -1;
                normal.Third *= -1;
            }
            return normal;
        }

        /// <summary>
        /// Downflow returns face opposite to FlowDirection; Upflow and every other flow type face
        /// opposite to FrontFlowDirection. ReversedFlow flips the result again, so for Downflow the
        /// return normal is the negated supply normal either way.
        /// </summary>
        [LaunchableMethod("CRAC Return")]
        public virtual CBTriple<double> GetReturnNormal(ICommContext context)
        {
            CBTriple<double> normal = new CBTriple<double>();
            if(this.Flow == FlowType.Downflow)
            {
                normal.First = -this.FlowDirection.X.Value;
                normal.Second = -this.FlowDirection.Y.Value;
                normal.Third = -this.FlowDirection.Z.Value;
            }
            else if(this.Flow == FlowType.Upflow)
            {
                normal.First = -this.FrontFlowDirection.X.Value;
                normal.Second = -this.FrontFlowDirection.Y.Value;
                normal.Third = -this.FrontFlowDirection.Z.Value;
            }
            else
            {
                normal.First = -this.FrontFlowDirection.X.Value;
                normal.Second = -this.FrontFlowDirection.Y.Value;
                normal.Third = -this.FrontFlowDirection.Z.Value;
            }
            if(this.ReversedFlow.Value)
            {
                normal.First *= -1;
                normal.Second *= -1;
                normal.Third *= -1;
            }
            return normal;
        }

        [LaunchableMethod("CRAC Return")]
        public virtual CBPair<double, double> GetAvailableReturnSize(ICommContext context)
        {
            
            // Side effect: every call clears the Quantity text on each existing return's normal
            // and on its three components, even though the result depends only on the unit's size
            // and normal.
            foreach (ReturnSupply r in this.Returns)
            {
                r.Normal.Quantity = "";
                r.Normal.X.Quantity = "";
                r.Normal.Y.Quantity = "";
                r.Normal.Z.Quantity = "";
            }
            
            // Copies the return normal into a TripletComm so its components can be tested one axis
            // at a time.
            TripletComm normal = null;
            normal = new TripletComm();
            var nr = GetReturnNormal(context);
            normal.X.Value = nr.First;
            normal.Y.Value = nr.Second;
            normal.Z.Value = nr.Third;
            
            // Flow in X
            if (GeometryComm.compareIsClose(Math.Abs(normal.X.Value), 1))
            {
                return new CBPair<double, double>(this.Size.Y.Value, this.Size.Z.Value);
            }
            // Flow in Y
            else if (GeometryComm.compareIsClose(Math.Abs(normal.Y.Value), 1))
            {
                return new CBPair<double, double>(this.Size.X.Value, this.Size.Z.Value);
            }
            // Flow in Z
            else if (GeometryComm.compareIsClose(Math.Abs(normal.Z.Value), 1))
            {
                return new CBPair<double, double>(this.Size.X.Value, this.Size.Y.Value);
            }
            // Invalid normal
            else
            {
                // A normal with no component close to ±1, such as (0.7,0.7,0), gives (0,0);
                // RebuildReturns treats this as a failure.
                return new CBPair<double, double>(0, 0);
            }

        }

        /// <summary>
        /// Returns [offset A, offset B, size A, size B] on the face's two in-plane axes, in the
        /// argument order SetReturnPosition takes. The list is empty when the index is past the
        /// end, the return reports no size, or the normal is not axis-aligned.
        /// </summary>
        [LaunchableMethod("CRAC Return")]
        public virtual List<double> GetReturnPosition(int returnIndex, ICommContext context)
        {
            List<double> data = new List<double>();
            if (returnIndex < Returns.Count)
            {
                var item = (ReturnSupply)Returns[returnIndex];
                if (item.HasSize(context))
                {
                    var normal = GetReturnNormal(context);
                    // An exception while reading values is logged with the unit's name and flow
                    // settings, and the data gathered so far is still returned.
                    try
                    {
                        double cx = this.Size.X.Value;
                        double cy = this.Size.Y.Value;
                        double cz = this.Size.Z.Value;
                        double sx = item.Size.X.Value;
                        double sy = item.Size.Y.Value;
                        double sz = item.Size.Z.Value;
                        double ox = item.BoundaryOffset.X.Value;
                        double oy = item.BoundaryOffset.Y.Value;
                        double oz = item.BoundaryOffset.Z.Value;

                        // Mapping to boundary geom
                        double bx = this.Transform.Translation.X.Value;
                        double by = this.Transform.Translation.Y.Value;
                        double bz = this.Transform.Translation.Z.Value;

                        // Get Normal
                        double nx = normal.First;
                        double ny = normal.Second;
                        double nz = normal.Third;

                        // Is Flowing X
                        bool xFlow = NumericUtilities.CompareIsClose(Math.Abs(nx), 1);
                        bool yFlow = NumericUtilities.CompareIsClose(Math.Abs(ny), 1);
                        bool zFlow = NumericUtilities.CompareIsClose(Math.Abs(nz), 1);

                        // X flow reads the Y and Z components, Y flow reads X and Z, and Z flow
                        // reads X and Y, matching how SetReturnPosition stores them.
                        if (xFlow)
                        {
                            data.Add(oy);
                            data.Add(oz);
                            data.Add(sy);
                            data.Add(sz);
                        }
                        else if (yFlow)
                        {
                            data.Add(ox);
                            data.Add(oz);
                            data.Add(sx);
                            data.Add(sz);
                        }
                        else if (zFlow)
                        {
                            data.Add(ox);
                            data.Add(oy);
                            data.Add(sx);
                            data.Add(sy);
                        }
                    }
                    catch (Exception ex)
                    {
                        context.CurrentApplication.GetMessageLibrary().AddError("Failed to build returns.", String.Format("Name = {3}, Flow = {0}, Flow_1 = {1}, Flow_2 = {2} ",
                        (Flow.ToString()), (FlowDirection.ToString()), (FrontFlowDirection.ToString()), Name),
                        context);
                    }
                }
            }
            return data;
        }

        /// <summary>
        /// Refits existing returns to the unit's current face: returns that overrun the face are
        /// shrunk, all returns have their placement recomputed, and any return whose layout cannot
        /// be read is dropped.
        /// </summary>
        [LaunchableMethod("CRAC Return")]
        public virtual void RebuildReturns(ICommContext context)
        {
            var availableSize = GetAvailableReturnSize(context);
            // If either face extent is zero, the problem is reported and no return is touched.
            if (availableSize.First == 0 || availableSize.Second == 0)
            {
                context.CurrentApplication.GetMessageLibrary().AddError("Failed to build returns.",
                                       String.Format("Name = {3}, Flow = {0}, Flow_1 = {1}, Flow_2 = {2} ",
                                       (Flow.ToString()), (FlowDirection.ToString()), (FrontFlowDirection.ToString()), Name),
                                       context);
                return;
            }
            // In debug mode sizes are not rewritten; only the translation is refreshed from the
            // stored boundary offsets.
            bool debug = context.CurrentApplication.IsRunningInDebugMode(context);
            // Walks from the last index down, so that if removing a return shrinks the list, the
            // indices still to visit are unaffected.
            for (int i = Returns.Count - 1; i >= 0; i--)
            {
                List<double> oldShape = GetReturnPosition(i, context);
                if (oldShape.Count > 0)
                {
                    if (!debug)
                    {
                        List<double> newShape = new List<double>(oldShape);
                        // Only the sizes are clamped and the offsets are kept. Example: with a
                        // face of (2,1) and shape [1.5, 0.2, 0.8, 0.5], the width becomes 2 − 1.5
                        // = 0.5 and the height 0.5 stays, since 0.2 + 0.5 ≤ 1.
                        if (oldShape[0] + oldShape[2] > availableSize.First || oldShape[1] + oldShape[3] > availableSize.Second)
                        {
                            if (oldShape[0] + oldShape[2] > availableSize.First)
                            {
                                newShape[2] = availableSize.First - oldShape[0];
                            }
                            if (oldShape[1] + oldShape[3] > availableSize.Second)
                            {
                                newShape[3] = availableSize.Second - oldShape[1];
                            }
                            SetReturnPosition(i, newShape[0], newShape[1], newShape[2], newShape[3], context);
                        }
                        else
                        {
                            // A return that already fits is rewritten unchanged, so its normal,
                            // description, size and translation are recomputed against the unit's
                            // current size and normal.
                            SetReturnPosition(i, oldShape[0], oldShape[1], oldShape[2], oldShape[3], context);
                        }
                    }
                    ((ReturnSupply)(Returns[i])).UpdateTranslationFromBoundaryOffsets(context);
                }
                else
                {
                    // A return for which GetReturnPosition yields nothing (no size or no
                    // axis-aligned normal) is removed.
                    Returns[i].RemoveFromParent();
                }
            }
        }

        /// <summary>
        /// Update return grille size (basic)
        /// </summary>
        /// <param name="returnIndex"></param>
        /// <param name="x"></param>
        /// <param name="z"></param>
        /// <param name="sx"></param>
        /// <param name="sz"></param>
        /// <param name="context"></param>
        [LaunchableMethod("CRAC Return")]
        public virtual void SetReturnPosition(int returnIndex, double x, double z, double sx, double sz, ICommContext context)
        {
            // Passes empty unit strings, so existing preferred units are kept, and an angle of 0.
            SetReturnPosition(returnIndex, x, "", z, "", sx, "", sz, "", 0, context);
        }

        /// <summary>
        /// Update return position from boundary offset
        /// </summary>
        /// <param name="returnIndex"></param>
        /// <param name="x"></param>
        /// <param name="z"></param>
        /// <param name="sx"></param>
        /// <param name="sz"></param>
        /// <param name="context"></param>
        [LaunchableMethod("CRAC Return")]
        public virtual void SetReturnPosition(int returnIndex, double x, string ux, double z, string uz, double sx, string usx, double sz, string usz, double angle, ICommContext context)
        {
            // Pads the list with default returns so any non-negative index is valid; for example,
            // index 4 on a list of 2 adds three returns.
            while (Returns.Count <= returnIndex)
            {
                Returns.AddDefaultObject(context);
            }
            ReturnSupply item = ((ReturnSupply)(Returns[returnIndex]));
            // The return's own normal is overwritten with the unit's current return normal before
            // the layout is applied.
            var normal = GetReturnNormal(context);
            item.Normal.X.Value = normal.First;
            item.Normal.Y.Value = normal.Second;
            item.Normal.Z.Value = normal.Third;
            // The description records the requested layout and normal as text.
            item.Description = String.Format("SetRetPos: x={0}, z={1}, sx={2}, sz={3}, nr={4}", x, z, sx, sz, item.Normal.ShortString);
            // Get Size
            double cx = this.Size.X.Value;
            double cy = this.Size.Y.Value;
            double cz = this.Size.Z.Value;
            // Mapping to boundary geom
            double bx = this.Transform.Translation.X.Value;
            double by = this.Transform.Translation.Y.Value;
            double bz = this.Transform.Translation.Z.Value;
            // Get Normal
            double nx = normal.First;
            double ny = normal.Second;
            double nz = normal.Third;
            // Is Flowing X
            bool xFlow = NumericUtilities.CompareIsClose(Math.Abs(nx), 1);
            bool yFlow = NumericUtilities.CompareIsClose(Math.Abs(ny), 1);
            bool zFlow = NumericUtilities.CompareIsClose(Math.Abs(nz), 1);
            // Temp
            bool xzeroFlow = NumericUtilities.CompareIsClose(nx, 0);
            bool yzeroFlow = NumericUtilities.CompareIsClose(ny, 0);
            bool zzeroFlow = NumericUtilities.CompareIsClose(nz, 0);
            // Temp
            bool xnegFlow = NumericUtilities.CompareIsClose(nx, -1);
            bool ynegFlow = NumericUtilities.CompareIsClose(ny, -1);
            bool znegFlow = NumericUtilities.CompareIsClose(nz, -1);
            // Switch depending on flow direction
            if (xFlow)
            {
                item.Size.X.Value = 0;
                item.Size.Y.Value = sx;
                if (!String.IsNullOrEmpty(usx)) { item.Size.Y.PreferredUnits = usx; }
                item.Size.Z.Value = sz;
                if (!String.IsNullOrEmpty(usz)) { item.Size.Z.PreferredUnits = usz; }
                item.BoundaryOffset.X.Value = 0;
                item.BoundaryOffset.Y.Value = x;
                if (!String.IsNullOrEmpty(ux)) { item.BoundaryOffset.Y.PreferredUnits = ux; }
                item.BoundaryOffset.Z.Value = z;
                if (!String.IsNullOrEmpty(uz)) { item.BoundaryOffset.Z.PreferredUnits = uz; }
                // The opening sits on the +X or −X face according to the normal's sign. Its centre
                // is measured from the unit's low Y and Z edges: with cy = 2, sx = 0.5 and x =
                // 0.1, Y is −1 + 0.25 + 0.1 = −0.65.
                item.Transform.Translation.X.Value = ((xnegFlow ? -cx : cx) * 0.5);
                item.Transform.Translation.Y.Value = (xnegFlow ? -cy * 0.5 + sx * 0.5 + x : -cy * 0.5 + sx * 0.5 + x);
                item.Transform.Translation.Z.Value = (xnegFlow ? -cz * 0.5 + sz * 0.5 + z : -cz * 0.5 + sz * 0.5 + z);
            }
            else if (yFlow)
            {
                item.Size.X.Value = sx;
                if (!String.IsNullOrEmpty(usx)) { item.Size.X.PreferredUnits = usx; }
                item.Size.Y.Value = 0;
                item.Size.Z.Value = sz;
                if (!String.IsNullOrEmpty(usz)) { item.Size.Z.PreferredUnits = usz; }
                item.BoundaryOffset.X.Value = x;
                if (!String.IsNullOrEmpty(ux)) { item.BoundaryOffset.X.PreferredUnits = ux; }
                item.BoundaryOffset.Y.Value = 0;
                item.BoundaryOffset.Z.Value = z;
                if (!String.IsNullOrEmpty(uz)) { item.BoundaryOffset.Z.PreferredUnits = uz; }
                // For Upflow, X is measured back from the +X side (cx = 2, sx = 0.5, x = 0.1 gives
                // 1 − 0.25 + 0.1 = 0.85). The face is +Y for a negative normal and −Y otherwise,
                // the opposite of the other flow types below.
                if (Flow == FlowType.Upflow)
                {
                    item.Transform.Translation.X.Value = (ynegFlow ? cx * 0.5 - sx * 0.5 + x : cx * 0.5 - sx * 0.5 + x);
                    item.Transform.Translation.Y.Value = (ynegFlow ? cy * 0.5 : -cy * 0.5);
                    item.Transform.Translation.Z.Value = (-cz * 0.5 + sz * 0.5 + z);
                }
                else
                {
                    // Other flow types measure X from the −X side, and put a negative-Y normal on
                    // the −Y face.
                    item.Transform.Translation.X.Value = (-cx * 0.5 + sx * 0.5 + x);
                    item.Transform.Translation.Y.Value = (ynegFlow ? -cy * 0.5 : cy * 0.5);
                    item.Transform.Translation.Z.Value = (-cz * 0.5 + sz * 0.5 + z);
                }
            }
            else if (zFlow)
            {
                item.Size.X.Value = sx;
                if (!String.IsNullOrEmpty(usx)) { item.Size.X.PreferredUnits = usx; }
                item.Size.Y.Value = sz;
                if (!String.IsNullOrEmpty(usz)) { item.Size.Y.PreferredUnits = usz; }
                item.Size.Z.Value = 0;
                item.BoundaryOffset.X.Value = x;
                if (!String.IsNullOrEmpty(ux)) { item.BoundaryOffset.X.PreferredUnits = ux; }
                item.BoundaryOffset.Y.Value = z;
                if (!String.IsNullOrEmpty(uz)) { item.BoundaryOffset.Y.PreferredUnits = uz; }
                item.BoundaryOffset.Z.Value = 0;
                // X and Y centres are measured from the low edges whatever the sign; the sign only
                // chooses the +Z or −Z face.
                item.Transform.Translation.X.Value = (znegFlow ? -cx * 0.5 + sx * 0.5 + x : -cx * 0.5 + sx * 0.5 + x);
                item.Transform.Translation.Y.Value = (znegFlow ? -cy * 0.5 + sz * 0.5 + z : -cy * 0.5 + sz * 0.5 + z);
                item.Transform.Translation.Z.Value = (znegFlow ? -cz * 0.5 : cz * 0.5);
            }
            else
            {
                // With no axis-aligned normal, only an error is logged. The item keeps its new
                // normal and description but its previous size, offset and translation.
                context.CurrentApplication.GetMessageLibrary().AddError("Invalid normal for CRAC Return",
                                      String.Format("Name = {3}, Flow = {0}, Flow_1 = {1}, Flow_2 = {2} ",
                                      (Flow.ToString()), (FlowDirection.ToString()), (FrontFlowDirection.ToString()), Name),
                                      context);
            }
        }

        /// <summary>
        /// Mirrors GetReturnPosition for supplies, using the supply normal and the same [offset A,
        /// offset B, size A, size B] order.
        /// </summary>
        [LaunchableMethod("CRAC Supply")]
        public virtual List<double> GetSupplyPosition(int supply, ICommContext context)
        {
            List<double> data = new List<double>();
            if (supply < Supplies.Count)
            {
                var item = (ReturnSupply)Supplies[supply];
                if (item.HasSize(context))
                {
                    var normal = GetSupplyNormal(context);
                    // Exceptions here are caught without logging, and whatever data was gathered
                    // is returned.
                    try
                    {
                        double cx = this.Size.X.Value;
                        double cy = this.Size.Y.Value;
                        double cz = this.Size.Z.Value;
                        double ox = item.BoundaryOffset.X.Value;
                        double oy = item.BoundaryOffset.Y.Value;
                        double oz = item.BoundaryOffset.Z.Value;
                        double sx = item.Size.X.Value;
                        double sy = item.Size.Y.Value;
                        double sz = item.Size.Z.Value;

                        // Get Normal
                        double nx = normal.First;
                        double ny = normal.Second;
                        double nz = normal.Third;

                        // Is Flowing X
                        bool xFlow = NumericUtilities.CompareIsClose(Math.Abs(nx), 1);
                        bool yFlow = NumericUtilities.CompareIsClose(Math.Abs(ny), 1);
                        bool zFlow = NumericUtilities.CompareIsClose(Math.Abs(nz), 1);

                        if (xFlow)
                        {
                            data.Add(oy);
                            data.Add(oz);
                            data.Add(sy);
                            data.Add(sz);
                        }
                        else if (yFlow)
                        {
                            data.Add(ox);
                            data.Add(oz);
                            data.Add(sx);
                            data.Add(sz);
                        }
                        else if (zFlow)
                        {
                            data.Add(ox);
                            data.Add(oy);
                            data.Add(sx);
                            data.Add(sy);
                        }
                    }
                    catch (Exception ex)
                    {
                        
                    }
                }
            }
            return data;
        }

        [LaunchableMethod("CRAC Supply")]
        public virtual void AutoDistributeSupplies(int numSupplies, ICommContext context)
        {
            // Same layout as AutoDistributeReturns, but the extent comes from
            // GetAvailableSupplySize and the list is rebuilt through SetSupplyPosition.
            Supplies.ClearAll();
            if (numSupplies <= 0) { numSupplies = 1; }
            var availSpace = GetAvailableSupplySize(context);
            var spacing = this.AutodistributeSpacing.Value;
            var availableLessBuff = new CBPair<double, double>(availSpace.First - spacing, availSpace.Second - spacing);
            // Flow direction
            bool xIsLonger = availSpace.First > availSpace.Second;
            // As for returns, one spacing per supply is taken off the longer axis before it is
            // divided evenly.
            availableLessBuff.First -= spacing * (xIsLonger ? numSupplies : 0);
            availableLessBuff.Second -= spacing * (!xIsLonger ? numSupplies : 0);
            // Set starting offsets
            var offX = spacing;
            var offY = spacing;
            // Calc single sixe
            var singSizeX = xIsLonger ? availableLessBuff.First / numSupplies : 0;
            var singSizeY = xIsLonger ? 0 : availableLessBuff.Second / numSupplies;
            // Increment
            CBPair<double, double> increment = new CBPair<double, double>(singSizeX + (xIsLonger ? spacing : 0),
                singSizeY + (xIsLonger ? 0 : spacing));
            // Set new available size
            var sizeWithBuff = new CBPair<double, double>(singSizeX == 0 ? availableLessBuff.First : singSizeX,
                singSizeY == 0 ? availableLessBuff.Second : singSizeY);
            // A near-zero size on either axis only raises a warning; the supplies are still placed
            // with that size.
            if(GeometryComm.compareIsClose(0, sizeWithBuff.First) || GeometryComm.compareIsClose(0, sizeWithBuff.Second))
            {
                context.CurrentApplication.GetMessageLibrary().AddWarning("Failed to get supply available size.", String.Format("Name = {3}, Flow = {0}, Flow_1 = {1}, Flow_2 = {2} ",
                (Flow.ToString()), (FlowDirection.ToString()), (FrontFlowDirection.ToString()), Name),
                context);
            }
            // Set initial position
            for (var s = 0; s < numSupplies; s++)
            {
                SetSupplyPosition(s, offX, offY, sizeWithBuff.First, sizeWithBuff.Second, context);
                // Downflow and Upflow step forward along the face. Other flow types step X
                // backwards: with a first offset of 0.1 and an increment of 0.633, X runs 0.1,
                // −0.533, −1.167. This only matters when X is the longer axis, since otherwise
                // increment.First is 0.
                if ((Flow == FlowType.Downflow) || (Flow == FlowType.Upflow))
                {
                    offX += increment.First;
                    offY += increment.Second;
                }
                else
                {
                    offX -= increment.First;
                    offY += increment.Second;
                }
                UpdateSupplyTranslation(s, context);
            }
        }
    }
}
