/*
 * Works out how far a duct that is being moved or resized must be corrected so that its locked
 * child ducts and its diffusers stay joined, and provides helpers to apply and refresh such moves.
 * The two locked-duct checks compare positions or sizes against m_continuityDistance. The diffuser
 * check compares end positions directly. All three return true together with a per-axis correction
 * triplet when a limit is broken. translateObjectBy applies an offset and passes the object to
 * refreshObject, which either defers or performs the engine refresh, and updateBoundingBox widens
 * a duct's bounds to cover another box. getTranslatingFace and getTranslationAxis detect the edit
 * by comparing OldSize and OldTranslation with the current Size and translation, so their answers
 * only mean something while those old values still hold the pre-edit state.
 */
#region

using System;
using System.Collections.Generic;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Graphics.Base;

#endregion

namespace Welvoro.CoolSim.Comms
{
    public partial class NewDuct : GeometryBrickComm
    {
        /// <summary>
        /// Checks each locked duct against its geometry parent, works out a per-axis correction
        /// that keeps them joined, and returns it in outsideDiff; returns true when any duct needed
        /// one. Connected ducts use gap tests against m_continuityDistance. Locked ducts, and ducts
        /// in ModifySize repair mode, use a bounds test instead. The corrections are merged as
        /// absolute per-axis maxima, so later ducts in the list are tested against the already
        /// enlarged value.
        /// </summary>
        private bool isDettachFromChildrens(List<NewDuct> lockedDucts, TripletComm currentOffset,
            out TripletComm outsideDiff, ICommContext context)
        {
            // Starts as a copy of currentOffset, so when no duct flags, the caller gets its own
            // offset back unchanged.
            outsideDiff = new TripletComm(currentOffset.X.Value, currentOffset.Y.Value, currentOffset.Z.Value);
            // Zero on every axis and only ever grows, keeping the largest absolute correction seen
            // per axis across all flagged ducts.
            var resolvingDiff = new TripletComm();

            var translatingFace = getTranslatingFace();

            // Once any duct flags, this stays true for the rest of the loop and becomes the return
            // value.
            var reslveDiffFlag = false;

            foreach (var lockedDuct in lockedDucts)
            {
                // Assign the default value
                var objectDetach = false;

                // The parent may be this duct or another one; the start and end of both the parent
                // and the locked duct feed the gap tests below.
                var parentDuct = lockedDuct.GetGeometryParent(context);

                var thisRootDuctStart = getObjectStart(parentDuct);
                var thisRootDuctEnd = getObjectEnd(parentDuct);

                var thisLockDuctStart = getObjectStart(lockedDuct);
                var thisLockDuctEnd = getObjectEnd(lockedDuct);

                var currentOffsetValue = new TripletComm();


                // The offset is applied only when the parent is another duct; when the parent is
                // this duct, the value stays zero and the raw start and end positions are
                // compared.
                if (parentDuct != this)
                {
                    currentOffsetValue.X.Value = currentOffset.X.Value;
                    currentOffsetValue.Y.Value = currentOffset.Y.Value;
                    currentOffsetValue.Z.Value = currentOffset.Z.Value;
                }

                var offsetDiff = 0.0d;

                // Connected ducts are tested on the two axes that lie in the plane of their
                // connected face: Y and Z for X faces, X and Z for Y faces, X and Y for Z faces.
                if (lockedDuct.ConnectedState)
                {
                    switch (lockedDuct.ConnectedFace)
                    {
                        case DuctFace.XMinFace:
                        case DuctFace.XMaxFace:

                            // First pass: the gap is the parent end minus the locked-duct start
                            // plus the offset. Example with m_continuityDistance 10: parent end Y
                            // 100, locked start Y 95 and zero offset give 5, which is below 10, so
                            // an outsideDiff.Y of 0 becomes 5 + 10 = 15.
                            offsetDiff = thisRootDuctEnd.Y.Value - thisLockDuctStart.Y.Value + currentOffsetValue.Y.Value;

                            if (offsetDiff < m_continuityDistance)
                            {
                                // The stored value is raised only when it is smaller than the gap,
                                // but the duct is flagged in either case.
                                if (outsideDiff.Y.Value < offsetDiff)
                                {
                                    outsideDiff.Y.Value = Math.Abs(offsetDiff) + m_continuityDistance;
                                }
                                objectDetach = true;
                            }

                            offsetDiff = thisRootDuctEnd.Z.Value - thisLockDuctStart.Z.Value + currentOffsetValue.Z.Value;

                            if (offsetDiff < m_continuityDistance)
                            {
                                if (outsideDiff.Z.Value < offsetDiff)
                                {
                                    outsideDiff.Z.Value = Math.Abs(offsetDiff) + m_continuityDistance;
                                }
                                objectDetach = true;
                            }
                            break;

                        case DuctFace.YMinFace:
                        case DuctFace.YMaxFace:

                            offsetDiff = thisRootDuctEnd.X.Value - thisLockDuctStart.X.Value + currentOffsetValue.X.Value;

                            if (offsetDiff < m_continuityDistance)
                            {
                                if (outsideDiff.X.Value < offsetDiff)
                                {
                                    outsideDiff.X.Value = Math.Abs(offsetDiff) + m_continuityDistance;
                                }
                                objectDetach = true;
                            }

                            offsetDiff = thisRootDuctEnd.Z.Value - thisLockDuctStart.Z.Value + currentOffsetValue.Z.Value;

                            if (offsetDiff < m_continuityDistance)
                            {
                                if (outsideDiff.Z.Value < offsetDiff)
                                {
                                    outsideDiff.Z.Value = Math.Abs(offsetDiff) + m_continuityDistance;
                                }
                                objectDetach = true;
                            }
                            break;

                        case DuctFace.ZMinFace:
                        case DuctFace.ZMaxFace:

                            offsetDiff = thisRootDuctEnd.X.Value - thisLockDuctStart.X.Value + currentOffsetValue.X.Value;

                            if (offsetDiff < m_continuityDistance)
                            {
                                if (outsideDiff.X.Value < offsetDiff)
                                {
                                    outsideDiff.X.Value = Math.Abs(offsetDiff) + m_continuityDistance;
                                }
                                objectDetach = true;
                            }

                            offsetDiff = thisRootDuctEnd.Y.Value - thisLockDuctStart.Y.Value + currentOffsetValue.Y.Value;

                            if (offsetDiff < m_continuityDistance)
                            {
                                if (outsideDiff.Y.Value < offsetDiff)
                                {
                                    outsideDiff.Y.Value = Math.Abs(offsetDiff) + m_continuityDistance;
                                }
                                objectDetach = true;
                            }
                            break;
                    }

                    // The second pass runs only when the first pass flagged nothing. It measures
                    // the locked-duct end past the parent start, minus the offset. Example with
                    // continuity 10: locked end Y 105, parent start Y 100 and zero offset give 5,
                    // so an outsideDiff.Y above 5 is set to 10 - 5 = 5.
                    if (!objectDetach)
                    {
                        switch (lockedDuct.ConnectedFace)
                        {
                            case DuctFace.XMinFace:
                            case DuctFace.XMaxFace:

                                offsetDiff = thisLockDuctEnd.Y.Value - thisRootDuctStart.Y.Value -
                                             currentOffsetValue.Y.Value;

                                if (offsetDiff < m_continuityDistance)
                                {
                                    // Here the stored value is replaced only when it exceeds the
                                    // gap, the opposite comparison from the first pass.
                                    if (outsideDiff.Y.Value > offsetDiff)
                                    {
                                        outsideDiff.Y.Value = m_continuityDistance - offsetDiff;
                                    }
                                    objectDetach = true;
                                }

                                offsetDiff = thisLockDuctEnd.Z.Value - thisRootDuctStart.Z.Value -
                                             currentOffsetValue.Z.Value;

                                if (offsetDiff < m_continuityDistance)
                                {
                                    if (outsideDiff.Z.Value > offsetDiff)
                                    {
                                        outsideDiff.Z.Value = m_continuityDistance - offsetDiff;
                                    }
                                    objectDetach = true;
                                }
                                break;

                            case DuctFace.YMinFace:
                            case DuctFace.YMaxFace:

                                offsetDiff = thisLockDuctEnd.X.Value - thisRootDuctStart.X.Value -
                                             currentOffsetValue.X.Value;

                                if (offsetDiff < m_continuityDistance)
                                {
                                    if (outsideDiff.X.Value > offsetDiff)
                                    {
                                        outsideDiff.X.Value = m_continuityDistance - offsetDiff;
                                    }
                                    objectDetach = true;
                                }

                                offsetDiff = thisLockDuctEnd.Z.Value - thisRootDuctStart.Z.Value -
                                             currentOffsetValue.Z.Value;

                                if (offsetDiff < m_continuityDistance)
                                {
                                    if (outsideDiff.Z.Value > offsetDiff)
                                    {
                                        outsideDiff.Z.Value = m_continuityDistance - offsetDiff;
                                    }
                                    objectDetach = true;
                                }
                                break;


                            case DuctFace.ZMinFace:
                            case DuctFace.ZMaxFace:

                                offsetDiff = thisLockDuctEnd.X.Value - thisRootDuctStart.X.Value -
                                             currentOffsetValue.X.Value;

                                if (offsetDiff < m_continuityDistance)
                                {
                                    if (outsideDiff.X.Value > offsetDiff)
                                    {
                                        outsideDiff.X.Value = m_continuityDistance - offsetDiff;
                                    }
                                    objectDetach = true;
                                }

                                offsetDiff = thisLockDuctEnd.Y.Value - thisRootDuctStart.Y.Value -
                                             currentOffsetValue.Y.Value;

                                if (offsetDiff < m_continuityDistance)
                                {
                                    if (outsideDiff.Y.Value > offsetDiff)
                                    {
                                        outsideDiff.Y.Value = m_continuityDistance - offsetDiff;
                                    }
                                    objectDetach = true;
                                }
                                break;
                        }
                    }

                    // Merges this duct's result into resolvingDiff as absolute values, so the sign
                    // is dropped and each axis keeps its largest magnitude.
                    if (objectDetach)
                    {
                        reslveDiffFlag = true;

                        if (resolvingDiff.X.Value < Math.Abs(outsideDiff.X.Value))
                        {
                            resolvingDiff.X.Value = Math.Abs(outsideDiff.X.Value);
                        }

                        if (resolvingDiff.Y.Value < Math.Abs(outsideDiff.Y.Value))
                        {
                            resolvingDiff.Y.Value = Math.Abs(outsideDiff.Y.Value);
                        }

                        if (resolvingDiff.Z.Value < Math.Abs(outsideDiff.Z.Value))
                        {
                            resolvingDiff.Z.Value = Math.Abs(outsideDiff.Z.Value);
                        }
                    }
                }
                else if (lockedDuct.LockState || RepairMode == DuctRepairMode.ModifySize)
                {
                    // Receives the per-axis overshoot reported by isOutSideParentBounds for the
                    // locked duct.
                    var relativeDiff = new TripletComm();

                    if (this != parentDuct)
                    {
                        // Temporarily shifts the parent by outsideDiff so that the bounds test
                        // sees it at its proposed position. This is skipped when the parent is
                        // this duct.
                        parentDuct.Transform.Translation.X.Value += outsideDiff.X.Value;
                        parentDuct.Transform.Translation.Y.Value += outsideDiff.Y.Value;
                        parentDuct.Transform.Translation.Z.Value += outsideDiff.Z.Value;
                    }

                    var diffuserOutside = lockedDuct.isOutSideParentBounds(out relativeDiff, context);

                    if (this != parentDuct)
                    {
                        // Subtracts the same amounts again, so the parent's translation ends as it
                        // was; no refresh is issued for the temporary move.
                        parentDuct.Transform.Translation.X.Value -= outsideDiff.X.Value;
                        parentDuct.Transform.Translation.Y.Value -= outsideDiff.Y.Value;
                        parentDuct.Transform.Translation.Z.Value -= outsideDiff.Z.Value;
                    }


                    // Merged exactly as for connected ducts: each axis keeps the largest absolute
                    // overshoot.
                    if (diffuserOutside)
                    {
                        reslveDiffFlag = true;

                        if (resolvingDiff.X.Value < Math.Abs(relativeDiff.X.Value))
                        {
                            resolvingDiff.X.Value = Math.Abs(relativeDiff.X.Value);
                        }

                        if (resolvingDiff.Y.Value < Math.Abs(relativeDiff.Y.Value))
                        {
                            resolvingDiff.Y.Value = Math.Abs(relativeDiff.Y.Value);
                        }

                        if (resolvingDiff.Z.Value < Math.Abs(relativeDiff.Z.Value))
                        {
                            resolvingDiff.Z.Value = Math.Abs(relativeDiff.Z.Value);
                        }
                    }
                }

                // Once any duct has flagged, outsideDiff is overwritten with the accumulated
                // maxima after every iteration, including iterations whose duct did not flag.
                if (reslveDiffFlag)
                {
                    outsideDiff.X.Value = resolvingDiff.X.Value;
                    outsideDiff.Y.Value = resolvingDiff.Y.Value;
                    outsideDiff.Z.Value = resolvingDiff.Z.Value;
                }
            }

            return reslveDiffFlag;
        }

        /// <summary>
        /// For each locked duct, checks the size left along the axis of its connected face once
        /// currentOffset is applied, and reports in violettingDiff the amount needed to restore
        /// m_continuityDistance. Returns true if any duct falls short. violettingDiff starts as a
        /// copy of currentOffset, and only the axis of each duct's connected face is touched.
        /// </summary>
        private bool isViolatingLockedDuctSize(List<NewDuct> lockedDucts, TripletComm currentOffset,
            out TripletComm violettingDiff, ICommContext context)
        {
            violettingDiff = new TripletComm(currentOffset.X.Value, currentOffset.Y.Value, currentOffset.Z.Value);

            var thisDuctStart = getObjectStart(this);
            var thisDuctEnd = getObjectEnd(this);

            var offsetViolation = false;

            foreach (var lockedDuct in lockedDucts)
            {
                var offsetDiff = 0.0d;

                var currentOffsetValue = new TripletComm();

                // A face outside the six cases, such as Unknown, matches no case and leaves that
                // duct unchecked.
                switch (lockedDuct.ConnectedFace)
                {
                    // Min faces add the offset to the locked duct's size. Example with continuity
                    // 10: size X 20 and offset X -15 give 5, a shortfall of 5, and because -15 <
                    // 5, violettingDiff.X becomes 5.
                    case DuctFace.XMinFace:

                        currentOffsetValue.X.Value = lockedDuct.Size.X.Value + currentOffset.X.Value;

                        if (currentOffsetValue.X.Value < m_continuityDistance)
                        {
                            offsetDiff = m_continuityDistance - currentOffsetValue.X.Value;

                            if (violettingDiff.X.Value < offsetDiff)
                            {
                                violettingDiff.X.Value = Math.Abs(offsetDiff);
                            }
                            offsetViolation = true;
                        }
                        break;

                    // Max faces subtract the offset and replace the stored value when it is
                    // larger. Example: size X 20 and offset X 15 give 5, a shortfall of 5, and
                    // because 15 > 5, violettingDiff.X becomes 5.
                    case DuctFace.XMaxFace:

                        currentOffsetValue.X.Value = lockedDuct.Size.X.Value - currentOffset.X.Value;

                        if (currentOffsetValue.X.Value < m_continuityDistance)
                        {
                            offsetDiff = m_continuityDistance - currentOffsetValue.X.Value;

                            if (violettingDiff.X.Value > offsetDiff)
                            {
                                violettingDiff.X.Value = Math.Abs(offsetDiff);
                            }
                            offsetViolation = true;
                        }
                        break;

                    case DuctFace.YMinFace:

                        currentOffsetValue.Y.Value = lockedDuct.Size.Y.Value + currentOffset.Y.Value;

                        if (currentOffsetValue.Y.Value < m_continuityDistance)
                        {
                            offsetDiff = m_continuityDistance - currentOffsetValue.Y.Value;

                            if (violettingDiff.Y.Value < offsetDiff)
                            {
                                violettingDiff.Y.Value = Math.Abs(offsetDiff);
                            }
                            offsetViolation = true;
                        }
                        break;

                    case DuctFace.YMaxFace:

                        currentOffsetValue.Y.Value = lockedDuct.Size.Y.Value - currentOffset.Y.Value;

                        if (currentOffsetValue.Y.Value < m_continuityDistance)
                        {
                            offsetDiff = m_continuityDistance - currentOffsetValue.Y.Value;

                            if (violettingDiff.Y.Value > offsetDiff)
                            {
                                violettingDiff.Y.Value = Math.Abs(offsetDiff);
                            }
                            offsetViolation = true;
                        }
                        break;

                    case DuctFace.ZMinFace:

                        currentOffsetValue.Z.Value = lockedDuct.Size.Z.Value + currentOffset.Z.Value;

                        if (currentOffsetValue.Z.Value < m_continuityDistance)
                        {
                            offsetDiff = m_continuityDistance - currentOffsetValue.Z.Value;

                            if (violettingDiff.Z.Value < offsetDiff)
                            {
                                violettingDiff.Z.Value = Math.Abs(offsetDiff);
                            }
                            offsetViolation = true;
                        }
                        break;

                    case DuctFace.ZMaxFace:

                        currentOffsetValue.Z.Value = lockedDuct.Size.Z.Value - currentOffset.Z.Value;

                        if (currentOffsetValue.Z.Value < m_continuityDistance)
                        {
                            offsetDiff = m_continuityDistance - currentOffsetValue.Z.Value;

                            if (violettingDiff.Z.Value > offsetDiff)
                            {
                                violettingDiff.Z.Value = Math.Abs(offsetDiff);
                            }
                            offsetViolation = true;
                        }
                        break;
                }
            }

            return offsetViolation;
        }

        /// <summary>
        /// When this duct's size has changed, reports how far any diffuser's end reaches past this
        /// duct's end on each axis, skipping diffusers on the resized face; returns true if any
        /// does. With no size change, it returns false with a zero triplet.
        /// </summary>
        private bool isVioletingDiffuserLocation(out TripletComm violettingDiff, ICommContext context)
        {
            // Starts at zero and keeps only the largest positive overshoot per axis, so it never
            // holds a negative value.
            violettingDiff = new TripletComm();

            var sourceViolation = false;

            var translatingFace = getTranslatingFace();

            if (translatingFace != DuctFace.Unknown)
            {
                var thisDuctEnd = getObjectEnd(this);

                var offsetDiff = 0.0d;

                foreach (Diffuser diffuser in Diffusers)
                {
                    // Diffusers connected to the face being resized are left out of the
                    // comparison.
                    if (translatingFace != diffuser.ConnectedFace)
                    {
                        var diffuserEnd = getObjectEnd(diffuser);

                        // Example: duct end X 50 and diffuser end X 58 give 8, which is kept if it
                        // is larger than any earlier diffuser's X overshoot.
                        if (thisDuctEnd.X.Value < diffuserEnd.X.Value)
                        {
                            offsetDiff = diffuserEnd.X.Value - thisDuctEnd.X.Value;

                            if (offsetDiff > violettingDiff.X.Value)
                            {
                                violettingDiff.X.Value = offsetDiff;
                            }
                            sourceViolation = true;
                        }

                        if (thisDuctEnd.Y.Value < diffuserEnd.Y.Value)
                        {
                            offsetDiff = diffuserEnd.Y.Value - thisDuctEnd.Y.Value;

                            if (offsetDiff > violettingDiff.Y.Value)
                            {
                                violettingDiff.Y.Value = offsetDiff;
                            }
                            sourceViolation = true;
                        }

                        if (thisDuctEnd.Z.Value < diffuserEnd.Z.Value)
                        {
                            offsetDiff = diffuserEnd.Z.Value - thisDuctEnd.Z.Value;

                            if (offsetDiff > violettingDiff.Z.Value)
                            {
                                violettingDiff.Z.Value = offsetDiff;
                            }
                            sourceViolation = true;
                        }
                    }
                }
            }
            return sourceViolation;
        }

        /// <summary>
        /// Adds the offset to the object's current translation, so repeated calls accumulate, and
        /// then refreshes the object; that refresh may be deferred, as refreshObject describes.
        /// </summary>
        private void translateObjectBy(IGeometryComm obj, TripletComm offset, ICommContext context)
        {
            obj.Transform.Translation.X.Value += offset.X.Value;
            obj.Transform.Translation.Y.Value += offset.Y.Value;
            obj.Transform.Translation.Z.Value += offset.Z.Value;

            refreshObject(obj as GeometryComm, context);
        }

        /// <summary>
        /// Refreshes an object only after resolving its root duct. While the object suspends engine
        /// updates, it is only marked as pending. Types other than NewDuct and Diffuser, and
        /// objects whose root resolves to null, get no refresh. The root is used only for this null
        /// check.
        /// </summary>
        private void refreshObject(GeometryComm obj, ICommContext context)
        {
            if (obj.IsSuspendingEngineUpdates)
            {
                obj.IsEngineUpdatePending = true;
                return;
            }

            IGeometryComm rootDuct = null;

            if (obj is NewDuct)
            {
                // A duct resolves its root through GetRootDuct called on the duct itself.
                rootDuct = GetRootDuct((NewDuct) obj, context);
            }
            else if (obj is Diffuser)
            {
                var parent = ((Diffuser) obj).GetGeometryParent(context);
                var duct = parent as NewDuct;
                // A diffuser uses its parent's root duct when the parent is a NewDuct, and
                // otherwise the parent itself.
                rootDuct = duct != null ? duct.GetRootDuct(duct, context) : parent;
            }

            if (rootDuct != null)
            {
                obj.RefreshObject(context);
            }
        }

        /// <summary>
        /// Grows duct.Bounds to enclose boxToCompare, one corner component at a time, and never
        /// shrinks it. Example: bounds X 0..10 with a box X -2..8 become X -2..10.
        /// </summary>
        private void updateBoundingBox(NewDuct duct, BoundingBoxComm boxToCompare, ICommContext context)
        {
            if (duct.Bounds.MinCorner.X.Value > boxToCompare.MinCorner.X.Value)
            {
                duct.Bounds.MinCorner.X.Value = boxToCompare.MinCorner.X.Value;
            }

            if (duct.Bounds.MinCorner.Y.Value > boxToCompare.MinCorner.Y.Value)
            {
                duct.Bounds.MinCorner.Y.Value = boxToCompare.MinCorner.Y.Value;
            }

            if (duct.Bounds.MinCorner.Z.Value > boxToCompare.MinCorner.Z.Value)
            {
                duct.Bounds.MinCorner.Z.Value = boxToCompare.MinCorner.Z.Value;
            }

            if (duct.Bounds.MaxCorner.X.Value < boxToCompare.MaxCorner.X.Value)
            {
                duct.Bounds.MaxCorner.X.Value = boxToCompare.MaxCorner.X.Value;
            }

            if (duct.Bounds.MaxCorner.Y.Value < boxToCompare.MaxCorner.Y.Value)
            {
                duct.Bounds.MaxCorner.Y.Value = boxToCompare.MaxCorner.Y.Value;
            }

            if (duct.Bounds.MaxCorner.Z.Value < boxToCompare.MaxCorner.Z.Value)
            {
                duct.Bounds.MaxCorner.Z.Value = boxToCompare.MaxCorner.Z.Value;
            }
        }

        /// <summary>
        /// Reports which axis changed size by comparing OldSize with Size under a 0.0001 tolerance,
        /// checking X, then Y, then Z. The first changed axis wins and the result is always its Max
        /// face, or Unknown when no axis changed. Example: OldSize (100, 50, 50) and Size (120, 50,
        /// 60) give XMaxFace.
        /// </summary>
        private DuctFace getTranslatingFace()
        {
            if (Math.Abs(OldSize.X.Value - Size.X.Value) > 0.0001)
            {
                return DuctFace.XMaxFace;
            }

            if (Math.Abs(OldSize.Y.Value - Size.Y.Value) > 0.0001)
            {
                return DuctFace.YMaxFace;
            }

            if (Math.Abs(OldSize.Z.Value - Size.Z.Value) > 0.0001)
            {
                return DuctFace.ZMaxFace;
            }

            return DuctFace.Unknown;
        }

        /// <summary>
        /// Classifies the move since OldTranslation as a single axis direction. The delta is the
        /// old value minus the current one, so a move from X 0 to X 10 gives -10 and returns NEG_X.
        /// </summary>
        private Axis getTranslationAxis()
        {
            var negXTranslate = false;
            var negYTranslate = false;
            var negZTranslate = false;
            var posXTranslate = false;
            var posYTranslate = false;
            var posZTranslate = false;

            var currentTransalation = new TripletComm();

            currentTransalation.X.Value = OldTranslation.X.Value - Transform.Translation.X.Value;
            currentTransalation.Y.Value = OldTranslation.Y.Value - Transform.Translation.Y.Value;
            currentTransalation.Z.Value = OldTranslation.Z.Value - Transform.Translation.Z.Value;

            // Components under 0.0001 in magnitude snap to zero so that rounding noise does not
            // count as movement.
            if (Math.Abs(currentTransalation.X.Value) < 0.0001)
            {
                currentTransalation.X.Value = 0.0d;
            }

            if (Math.Abs(currentTransalation.Y.Value) < 0.0001)
            {
                currentTransalation.Y.Value = 0.0d;
            }

            if (Math.Abs(currentTransalation.Z.Value) < 0.0001)
            {
                currentTransalation.Z.Value = 0.0d;
            }

            if ((currentTransalation.X.Value) < 0.0d)
            {
                negXTranslate = true;
            }
            else if ((currentTransalation.X.Value) > 0.0d)
            {
                posXTranslate = true;
            }

            if ((currentTransalation.Y.Value) < 0.0d)
            {
                negYTranslate = true;
            }
            else if ((currentTransalation.Y.Value) > 0.0d)
            {
                posYTranslate = true;
            }

            if ((currentTransalation.Z.Value) < 0.0d)
            {
                negZTranslate = true;
            }
            else if ((currentTransalation.Z.Value) > 0.0d)
            {
                posZTranslate = true;
            }

            // The negative tests come first, and each needs exactly one negative component while
            // ignoring positives, so a delta of (-5, 3, 0) returns NEG_X. The positive tests then
            // need exactly one positive component, so (-1, -1, 2) returns Z.
            if (negXTranslate && !negYTranslate && !negZTranslate)
            {
                return Axis.NEG_X;
            }
            if (!negXTranslate && negYTranslate && !negZTranslate)
            {
                return Axis.NEG_Y;
            }
            if (!negXTranslate && !negYTranslate && negZTranslate)
            {
                return Axis.NEG_Z;
            }
            if (posXTranslate && !posYTranslate && !posZTranslate)
            {
                return Axis.X;
            }
            if (!posXTranslate && posYTranslate && !posZTranslate)
            {
                return Axis.Y;
            }
            if (!posXTranslate && !posYTranslate && posZTranslate)
            {
                return Axis.Z;
            }

            // Reached when nothing moved, or when neither sign appears on exactly one axis, such
            // as (-1, -2, 0) or (1, 2, 0).
            return Axis.UNKNOWN;
        }
    }
}
