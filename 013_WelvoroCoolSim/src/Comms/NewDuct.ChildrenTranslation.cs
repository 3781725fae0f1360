/*
 * Moves this duct's children and locked ducts to follow a change in the duct's translation, and
 * repairs the duct's own size and position so the result stays consistent. A displacement is taken
 * from the difference between the current and old translation, doubled when resizing. It is then
 * corrected in stages: against the parent duct, the diffusers, the children the duct would detach
 * from, and the locked ducts. Each stage writes both into this duct's Size or Transform and into
 * the shared translation triplet, so every later stage sees the corrected value and the order of
 * stages matters. The final displacement moves the valid translatable children and stretches or
 * shrinks the valid locked ducts, and a room-bounds correction is applied to the same set
 * afterwards. When useLock is false, locked ducts are unlocked for the whole pass and then
 * relocked and refreshed.
 */
using Welvoro.Comm;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.CoolSimRSFLib;
using Welvoro.Graphics.Base;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Media.Media3D;

namespace Welvoro.CoolSim.Comms
{
    public partial class NewDuct : GeometryBrickComm
    {
        /// <summary>
        /// useLock false means locked child ducts are unlocked for the duration of the pass.
        /// RepairMode chooses between moving the duct whole (Translate) and moving one face by
        /// resizing (ModifySize), and almost every branch below splits on it.
        /// </summary>
        private void updateChildrensTranslation(bool useLock, ICommContext context)
        {
            List<IGeometryComm> allChildrens = GetAllGeometryChildren(context);
            // This list is taken before LockState is cleared, and the same list is relocked and
            // refreshed at the end of the method.
            List<NewDuct> lockedDucts = getAllLockedDucts(allChildrens, context);
            if (!useLock)
            {
                foreach (NewDuct duct in lockedDucts)
                {
                    duct.LockState = false;
                }
            }
            // If RepairMode is neither Translate nor ModifySize, translation keeps whatever a new
            // TripletComm holds, and the later stages adjust that value.
            TripletComm translation = new TripletComm();
            if (RepairMode == DuctRepairMode.Translate)
            {
                // Translate mode: the displacement is the plain change of the center; old X 100
                // and new X 130 give 30.
                translation.X.Value = Transform.Translation.X.Value - OldTranslation.X.Value;
                translation.Y.Value = Transform.Translation.Y.Value - OldTranslation.Y.Value;
                translation.Z.Value = Transform.Translation.Z.Value - OldTranslation.Z.Value;
            }
            else if (RepairMode == DuctRepairMode.ModifySize)
            {
                // In ModifySize the later repairs pair a size change of r with a center shift of r
                // * 0.5, so the dragged face moves twice as far as the center. Doubling turns a
                // center shift of 30 into a face movement of 60.
                translation.X.Value = (Transform.Translation.X.Value - OldTranslation.X.Value) * 2;
                translation.Y.Value = (Transform.Translation.Y.Value - OldTranslation.Y.Value) * 2;
                translation.Z.Value = (Transform.Translation.Z.Value - OldTranslation.Z.Value) * 2;
            }
            // Only the valid subset of translatable children is moved later, both by the final
            // translation and by the room correction.
            List<IGeometryComm> translableObjects = getAllTranslableObjects(allChildrens, context);
            List<IGeometryComm> validTranslableObjects = getValidTranslableObjects(translableObjects, context);
            List<NewDuct> allLockedDucts = getAllLockedDucts(allChildrens, context);
            // The valid locked ducts are filtered against the valid translatable objects. These
            // are the ducts that get resized at the end.
            List<NewDuct> validLockedDucts = getValidLockedDucts(allLockedDucts, validTranslableObjects, context);
            // The parent checks run only when the geometry parent is itself a NewDuct; otherwise
            // translation goes on unchanged.
            if (GetGeometryParent(context) is NewDuct)
            {
                TripletComm repair = new TripletComm();
                if (ConnectedState)
                {
                    // When connected, a detach from the parent is undone by moving this duct by
                    // the repair offset. The displacement is then re-read from the plain delta,
                    // which drops the ModifySize doubling.
                    if (isDettachFromParent(out repair, context))
                    {
                        translateObjectBy(this, repair, context);
                        translation.X.Value = Transform.Translation.X.Value - OldTranslation.X.Value;
                        translation.Y.Value = Transform.Translation.Y.Value - OldTranslation.Y.Value;
                        translation.Z.Value = Transform.Translation.Z.Value - OldTranslation.Z.Value;
                    }
                }
                else
                {
                    // When not connected, the repair applies only if the duct sticks out of the
                    // parent's bounds.
                    if (isOutSideParentBounds(out repair, context))
                    {
                        if (RepairMode == DuctRepairMode.Translate)
                        {
                            // Translate mode shifts the whole duct back inside and recomputes the
                            // plain delta, just as the connected case does.
                            translateObjectBy(this, repair, context);
                            translation.X.Value = Transform.Translation.X.Value - OldTranslation.X.Value;
                            translation.Y.Value = Transform.Translation.Y.Value - OldTranslation.Y.Value;
                            translation.Z.Value = Transform.Translation.Z.Value - OldTranslation.Z.Value;
                        }
                        else if (RepairMode == DuctRepairMode.ModifySize)
                        {
                            // Shrinks by the magnitude of the repair and moves the center by half
                            // the signed repair, so one face stays put. With size 200 and repair X
                            // -20, the size becomes 180, the center moves -10, and a translation
                            // of 60 drops to 40.
                            Size.X.Value = Size.X.Value - Math.Abs(repair.X.Value);
                            Size.Y.Value = Size.Y.Value - Math.Abs(repair.Y.Value);
                            Size.Z.Value = Size.Z.Value - Math.Abs(repair.Z.Value);
                            Transform.Translation.X.Value = Transform.Translation.X.Value + repair.X.Value * 0.5;
                            Transform.Translation.Y.Value = Transform.Translation.Y.Value + repair.Y.Value * 0.5;
                            Transform.Translation.Z.Value = Transform.Translation.Z.Value + repair.Z.Value * 0.5;
                            translation.X.Value = translation.X.Value - Math.Abs(repair.X.Value);
                            translation.Y.Value = translation.Y.Value - Math.Abs(repair.Y.Value);
                            translation.Z.Value = translation.Z.Value - Math.Abs(repair.Z.Value);
                        }
                    }
                }
            }
            if (Diffusers.Count > 0)
            {
                // The diffuser check runs only when resizing and only if the duct carries at least
                // one diffuser.
                if (RepairMode == DuctRepairMode.ModifySize)
                {
                    TripletComm repair = new TripletComm();
                    if (isVioletingDiffuserLocation(out repair, context))
                    {
                        // Grows by the signed repair and moves the center half as far, so the
                        // opposite face stays fixed. The dragged face's displacement gains the
                        // full repair; a repair of 12 adds 12 to the size and 6 to the center.
                        Size.X.Value = Size.X.Value + repair.X.Value;
                        Size.Y.Value = Size.Y.Value + repair.Y.Value;
                        Size.Z.Value = Size.Z.Value + repair.Z.Value;
                        Transform.Translation.X.Value = Transform.Translation.X.Value + repair.X.Value * 0.5;
                        Transform.Translation.Y.Value = Transform.Translation.Y.Value + repair.Y.Value * 0.5;
                        Transform.Translation.Z.Value = Transform.Translation.Z.Value + repair.Z.Value * 0.5;
                        translation.X.Value = translation.X.Value + repair.X.Value;
                        translation.Y.Value = translation.Y.Value + repair.Y.Value;
                        translation.Z.Value = translation.Z.Value + repair.Z.Value;
                    }
                }
            }
            List<NewDuct> movingChildren = new List<NewDuct>();
            // The children the duct must not detach from are the locked ducts plus every direct
            // subduct.
            movingChildren.AddRange(allLockedDucts);
            foreach (NewDuct subduct in Subducts)
            {
                movingChildren.Add(subduct);
            }
            TripletComm dettachOffset;
            if (isDettachFromChildrens(movingChildren, translation, out dettachOffset, context))
            {
                if (RepairMode == DuctRepairMode.Translate)
                {
                    // Translate mode: on a positive axis the offset is subtracted, and on a
                    // negative axis it is added. With axis X, offset 15 and translation 40, the
                    // center moves back 15 and translation becomes 25. Any other axis value leaves
                    // both unchanged.
                    Axis translateAxis = getTranslationAxis();
                    if (translateAxis == Axis.X || translateAxis == Axis.Y || translateAxis == Axis.Z)
                    {
                        Transform.Translation.X.Value = Transform.Translation.X.Value - dettachOffset.X.Value;
                        Transform.Translation.Y.Value = Transform.Translation.Y.Value - dettachOffset.Y.Value;
                        Transform.Translation.Z.Value = Transform.Translation.Z.Value - dettachOffset.Z.Value;
                        translation.X.Value = translation.X.Value - dettachOffset.X.Value;
                        translation.Y.Value = translation.Y.Value - dettachOffset.Y.Value;
                        translation.Z.Value = translation.Z.Value - dettachOffset.Z.Value;
                    }
                    else if (translateAxis == Axis.NEG_X || translateAxis == Axis.NEG_Y || translateAxis == Axis.NEG_Z)
                    {
                        Transform.Translation.X.Value = Transform.Translation.X.Value + dettachOffset.X.Value;
                        Transform.Translation.Y.Value = Transform.Translation.Y.Value + dettachOffset.Y.Value;
                        Transform.Translation.Z.Value = Transform.Translation.Z.Value + dettachOffset.Z.Value;
                        translation.X.Value = translation.X.Value + dettachOffset.X.Value;
                        translation.Y.Value = translation.Y.Value + dettachOffset.Y.Value;
                        translation.Z.Value = translation.Z.Value + dettachOffset.Z.Value;
                    }
                }
                else if (RepairMode == DuctRepairMode.ModifySize)
                {
                    // minus is set only when a max face is dragged in the positive direction along
                    // its own axis. For min faces or other values it stays false.
                    DuctFace face = getTranslatingFace();
                    bool minus = false;
                    switch (face)
                    {
                        case DuctFace.XMaxFace:
                            minus = translation.X.Value > 0;
                            break;
                        case DuctFace.YMaxFace:
                            minus = translation.Y.Value > 0;
                            break;
                        case DuctFace.ZMaxFace:
                            minus = translation.Z.Value > 0;
                            break;
                    }
                    //判断是Copy还是Move
                    if ((face == DuctFace.XMaxFace && ConnectedFace == DuctFace.XMinFace)
                        || (face == DuctFace.YMaxFace && ConnectedFace == DuctFace.YMinFace)
                        || (face == DuctFace.ZMaxFace && ConnectedFace == DuctFace.ZMinFace))//Move
                    {
                        // Move case, where the dragged max face is opposite the connected min
                        // face: the size grows by the offset and the center steps back by half.
                        // With offset X 10, a size of 200 becomes 210 and the center moves -5.
                        Size.X.Value = Size.X.Value + dettachOffset.X.Value;
                        Size.Y.Value = Size.Y.Value + dettachOffset.Y.Value;
                        Size.Z.Value = Size.Z.Value + dettachOffset.Z.Value;
                        Transform.Translation.X.Value = Transform.Translation.X.Value - dettachOffset.X.Value * 0.5;
                        Transform.Translation.Y.Value = Transform.Translation.Y.Value - dettachOffset.Y.Value * 0.5;
                        Transform.Translation.Z.Value = Transform.Translation.Z.Value - dettachOffset.Z.Value * 0.5;
                        translation.X.Value = translation.X.Value + dettachOffset.X.Value;
                        translation.Y.Value = translation.Y.Value + dettachOffset.Y.Value;
                        translation.Z.Value = translation.Z.Value + dettachOffset.Z.Value;
                    }
                    else if (minus)//Copy
                    {
                        // Copy case, where a max face moves outward: the size shrinks by the
                        // offset, the center moves back by half, and the displacement handed to
                        // children drops by the full offset.
                        Size.X.Value = Size.X.Value - dettachOffset.X.Value;
                        Size.Y.Value = Size.Y.Value - dettachOffset.Y.Value;
                        Size.Z.Value = Size.Z.Value - dettachOffset.Z.Value;
                        Transform.Translation.X.Value = Transform.Translation.X.Value - dettachOffset.X.Value * 0.5;
                        Transform.Translation.Y.Value = Transform.Translation.Y.Value - dettachOffset.Y.Value * 0.5;
                        Transform.Translation.Z.Value = Transform.Translation.Z.Value - dettachOffset.Z.Value * 0.5;
                        translation.X.Value = translation.X.Value - dettachOffset.X.Value;
                        translation.Y.Value = translation.Y.Value - dettachOffset.Y.Value;
                        translation.Z.Value = translation.Z.Value - dettachOffset.Z.Value;
                    }
                    else//Copy_Move
                    {
                        // Copy_Move case: the size grows, the center moves forward by half, and
                        // the displacement gains the full offset.
                        Size.X.Value = Size.X.Value + dettachOffset.X.Value;
                        Size.Y.Value = Size.Y.Value + dettachOffset.Y.Value;
                        Size.Z.Value = Size.Z.Value + dettachOffset.Z.Value;
                        Transform.Translation.X.Value = Transform.Translation.X.Value + dettachOffset.X.Value * 0.5;
                        Transform.Translation.Y.Value = Transform.Translation.Y.Value + dettachOffset.Y.Value * 0.5;
                        Transform.Translation.Z.Value = Transform.Translation.Z.Value + dettachOffset.Z.Value * 0.5;
                        translation.X.Value = translation.X.Value + dettachOffset.X.Value;
                        translation.Y.Value = translation.Y.Value + dettachOffset.Y.Value;
                        translation.Z.Value = translation.Z.Value + dettachOffset.Z.Value;
                    }
                }
            }
            if (validLockedDucts.Count > 0)
            {
                TripletComm dettachValue = new TripletComm();
                // The check reports in dettachValue how far the move would push the valid locked
                // ducts past their allowed size. It runs only when such ducts exist.
                if (isViolatingLockedDuctSize(validLockedDucts, translation, out dettachValue, context))
                {
                    if (RepairMode == DuctRepairMode.Translate)
                    {
                        Axis translateAxis = getTranslationAxis();
                        if (translateAxis == Axis.X || translateAxis == Axis.Y || translateAxis == Axis.Z)
                        {
                            // Same sign rule as the detach repair: subtract on a positive axis and
                            // add on a negative one, for both the center and the displacement.
                            Transform.Translation.X.Value = Transform.Translation.X.Value - dettachValue.X.Value;
                            Transform.Translation.Y.Value = Transform.Translation.Y.Value - dettachValue.Y.Value;
                            Transform.Translation.Z.Value = Transform.Translation.Z.Value - dettachValue.Z.Value;
                            translation.X.Value = translation.X.Value - dettachValue.X.Value;
                            translation.Y.Value = translation.Y.Value - dettachValue.Y.Value;
                            translation.Z.Value = translation.Z.Value - dettachValue.Z.Value;
                        }
                        else if (translateAxis == Axis.NEG_X || translateAxis == Axis.NEG_Y || translateAxis == Axis.NEG_Z)
                        {
                            Transform.Translation.X.Value = Transform.Translation.X.Value + dettachValue.X.Value;
                            Transform.Translation.Y.Value = Transform.Translation.Y.Value + dettachValue.Y.Value;
                            Transform.Translation.Z.Value = Transform.Translation.Z.Value + dettachValue.Z.Value;
                            translation.X.Value = translation.X.Value + dettachValue.X.Value;
                            translation.Y.Value = translation.Y.Value + dettachValue.Y.Value;
                            translation.Z.Value = translation.Z.Value + dettachValue.Z.Value;
                        }
                    }
                    else if (RepairMode == DuctRepairMode.ModifySize)
                    {
                        // The size always shrinks by dettachValue here. Only the direction of the
                        // half center shift and of the displacement correction depends on the
                        // axis; with axis X and value 8 the size drops 8, the center moves -4 and
                        // translation drops 8.
                        Size.X.Value = Size.X.Value - dettachValue.X.Value;
                        Size.Y.Value = Size.Y.Value - dettachValue.Y.Value;
                        Size.Z.Value = Size.Z.Value - dettachValue.Z.Value;
                        Axis translateAxis = getTranslationAxis();
                        if (translateAxis == Axis.X || translateAxis == Axis.Y || translateAxis == Axis.Z)
                        {
                            Transform.Translation.X.Value = Transform.Translation.X.Value - dettachValue.X.Value * 0.5;
                            Transform.Translation.Y.Value = Transform.Translation.Y.Value - dettachValue.Y.Value * 0.5;
                            Transform.Translation.Z.Value = Transform.Translation.Z.Value - dettachValue.Z.Value * 0.5;
                            translation.X.Value = translation.X.Value - dettachValue.X.Value;
                            translation.Y.Value = translation.Y.Value - dettachValue.Y.Value;
                            translation.Z.Value = translation.Z.Value - dettachValue.Z.Value;
                        }
                        else
                        {
                            Transform.Translation.X.Value = Transform.Translation.X.Value + dettachValue.X.Value * 0.5;
                            Transform.Translation.Y.Value = Transform.Translation.Y.Value + dettachValue.Y.Value * 0.5;
                            Transform.Translation.Z.Value = Transform.Translation.Z.Value + dettachValue.Z.Value * 0.5;
                            translation.X.Value = translation.X.Value + dettachValue.X.Value;
                            translation.Y.Value = translation.Y.Value + dettachValue.Y.Value;
                            translation.Z.Value = translation.Z.Value + dettachValue.Z.Value;
                        }
                    }
                }
            }
            // Every valid translatable child is moved by the fully corrected displacement.
            foreach (IGeometryComm component in validTranslableObjects)
            {
                translateObjectBy(component, translation, context);
            }
            foreach (NewDuct duct in validLockedDucts)
            {
                // Taking Size as spread evenly about the center, a positive-axis duct of size 300
                // moved by 40 becomes 260 with its center +20. Its max face stays fixed while its
                // min face follows. A negative-axis duct becomes 340 with its center +20, so its
                // min face stays fixed and its max face follows.
                if (duct.Axis == Axis.X || duct.Axis == Axis.Y || duct.Axis == Axis.Z)
                {
                    duct.Size.X.Value = duct.Size.X.Value - translation.X.Value;
                    duct.Size.Y.Value = duct.Size.Y.Value - translation.Y.Value;
                    duct.Size.Z.Value = duct.Size.Z.Value - translation.Z.Value;
                }
                else
                {
                    duct.Size.X.Value = duct.Size.X.Value + translation.X.Value;
                    duct.Size.Y.Value = duct.Size.Y.Value + translation.Y.Value;
                    duct.Size.Z.Value = duct.Size.Z.Value + translation.Z.Value;
                }
                duct.Transform.Translation.X.Value = duct.Transform.Translation.X.Value + translation.X.Value * 0.5;
                duct.Transform.Translation.Y.Value = duct.Transform.Translation.Y.Value + translation.Y.Value * 0.5;
                duct.Transform.Translation.Z.Value = duct.Transform.Translation.Z.Value + translation.Z.Value * 0.5;

            }
            //计算Bounds
            updateBounds(context);
            //判断Bounds是否在Room之外的
            if (RepairMode == DuctRepairMode.Translate)
            {
                // Translate mode moves this duct, its valid children and its valid locked ducts
                // together by the room offset. The locked ducts absorb the offset with the same
                // face-fixed resize rule used above.
                TripletComm boundsOffset = new TripletComm();
                if (isBoundOutsideRoom(out boundsOffset, context))
                {
                    foreach (IGeometryComm component in validTranslableObjects)
                    {
                        translateObjectBy(component, boundsOffset, context);
                    }
                    translateObjectBy(this, boundsOffset, context);
                    foreach (NewDuct duct in validLockedDucts)
                    {
                        if (duct.Axis == Axis.X || duct.Axis == Axis.Y || duct.Axis == Axis.Z)
                        {
                            duct.Size.X.Value = duct.Size.X.Value - boundsOffset.X.Value;
                            duct.Size.Y.Value = duct.Size.Y.Value - boundsOffset.Y.Value;
                            duct.Size.Z.Value = duct.Size.Z.Value - boundsOffset.Z.Value;
                        }
                        else
                        {
                            duct.Size.X.Value = duct.Size.X.Value + boundsOffset.X.Value;
                            duct.Size.Y.Value = duct.Size.Y.Value + boundsOffset.Y.Value;
                            duct.Size.Z.Value = duct.Size.Z.Value + boundsOffset.Z.Value;
                        }
                        duct.Transform.Translation.X.Value = duct.Transform.Translation.X.Value + boundsOffset.X.Value * 0.5;
                        duct.Transform.Translation.Y.Value = duct.Transform.Translation.Y.Value + boundsOffset.Y.Value * 0.5;
                        duct.Transform.Translation.Z.Value = duct.Transform.Translation.Z.Value + boundsOffset.Z.Value * 0.5;
                    }
                }
            }
            else if (RepairMode == DuctRepairMode.ModifySize)
            {
                // ModifySize mode moves the children and resizes the locked ducts by the negated
                // offset through setSizeWithOffset. This duct is resized rather than moved whole.
                TripletComm boundsValue = new TripletComm();
                if (isBoundOutsideRoom(out boundsValue, context))
                {
                    foreach (IGeometryComm component in validTranslableObjects)
                    {
                        translateObjectBy(component, boundsValue, context);
                    }
                    foreach (NewDuct duct in validLockedDucts)
                    {
                        TripletComm lockedOffset = new TripletComm();
                        lockedOffset.X.Value = -boundsValue.X.Value;
                        lockedOffset.Y.Value = -boundsValue.Y.Value;
                        lockedOffset.Z.Value = -boundsValue.Z.Value;
                        setSizeWithOffset(duct, lockedOffset, context);
                    }
                    // The sign depends on which face is connected. On a max face the size gains
                    // the signed offset, on a min face it loses it, and otherwise it shrinks by
                    // the magnitude. The center always moves by half the signed offset; for
                    // example, an offset of -6 on a max face shrinks the size by 6 and moves the
                    // center -3.
                    if (ConnectedFace == DuctFace.XMaxFace || ConnectedFace == DuctFace.YMaxFace || ConnectedFace == DuctFace.ZMaxFace)
                    {
                        Size.X.Value = Size.X.Value + boundsValue.X.Value;
                        Size.Y.Value = Size.Y.Value + boundsValue.Y.Value;
                        Size.Z.Value = Size.Z.Value + boundsValue.Z.Value;
                    }
                    else if (ConnectedFace == DuctFace.XMinFace || ConnectedFace == DuctFace.YMinFace || ConnectedFace == DuctFace.ZMinFace)
                    {
                        Size.X.Value = Size.X.Value - boundsValue.X.Value;
                        Size.Y.Value = Size.Y.Value - boundsValue.Y.Value;
                        Size.Z.Value = Size.Z.Value - boundsValue.Z.Value;
                    }
                    else
                    {
                        Size.X.Value = Size.X.Value - Math.Abs(boundsValue.X.Value);
                        Size.Y.Value = Size.Y.Value - Math.Abs(boundsValue.Y.Value);
                        Size.Z.Value = Size.Z.Value - Math.Abs(boundsValue.Z.Value);
                    }
                    Transform.Translation.X.Value = Transform.Translation.X.Value + boundsValue.X.Value * 0.5;
                    Transform.Translation.Y.Value = Transform.Translation.Y.Value + boundsValue.Y.Value * 0.5;
                    Transform.Translation.Z.Value = Transform.Translation.Z.Value + boundsValue.Z.Value * 0.5;
                }
            }
            // Only the ducts unlocked at the start are relocked, and each is refreshed so its
            // changed size and position take effect.
            if (!useLock)
            {
                foreach (NewDuct duct in lockedDucts)
                {
                    duct.LockState = true;
                    GeometryComm comm = duct;
                    refreshObject(comm, context);
                }
            }
        }
    }
}
