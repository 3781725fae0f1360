/*
 * Keeps recycled objects and an undo/redo history of document edits. The recording methods save a
 * target's state onto the undo stack through RawDoSnapShot, which also clears the redo stack. The
 * target is addressed by a path relative to a reference object's GUID. Undo and redo both run
 * applyOperation, which pops a group of snapshots from one stack and first records their inverses
 * with captureInverse, before anything changes. It then applies each popped snapshot with
 * doSnapShot and pushes the inverses onto the other stack. Recording is gated by a suspension
 * stack that starts out suspended, and a flag drops snapshots raised while one is being applied.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Guids;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Extensions
{
    /** \addtogroup Base 
  *  @{
  */

    /** \addtogroup MyComm
     *  @{
     */

    /**
     * \brief The RecycleLibrary is responsible for storing recycled objects. Also, this library
     * is used for 'undo' and 'redo' operations - where a 'snapshot' is taken for each operation. 
     * 
     * Extending the \ref ApplicationLibraryComm, this very basic library does not interact with any 
     * underlying database. It simply uses an internal list to maintain the recycled comm objects.
     * 
     */
    public class RecycleLibrary : ApplicationLibraryComm<RecycleComm>
    {
        /// <summary>
        /// Set to true each time a snapshot is recorded by RawDoSnapShot or RawDoSnapShotToRedu;
        /// nothing in this class sets it back to false.
        /// </summary>
        public bool m_firstTime;

        /// <summary>
        /// Undo history; the most recently recorded or redone step is on top and is the first one
        /// RawUndoSnapShot pops.
        /// </summary>
        private Stack<RLSnapShot> m_snapShots;
        /// <summary>
        /// Redo history, filled with the inverses built while undoing; any new snapshot recorded by
        /// RawDoSnapShot empties it.
        /// </summary>
        private Stack<RLSnapShot> m_redoSnapShots;
        /// <summary>
        /// Written only by RawDoSnapShotToRedu; it is not pushed onto either stack.
        /// </summary>
        private RLSnapShot m_currentSnap = new RLSnapShot();
        private RLSnapShot m_lastUndo = new RLSnapShot();
        private RLSnapShot m_lastRedo = new RLSnapShot();
        /// <summary>
        /// The snapshot returned by the latest undo or redo; before any undo or redo it is a
        /// default-constructed RLSnapShot.
        /// </summary>
        private RLSnapShot m_lastSnap = new RLSnapShot();

        // The kind of last operation so we know when changes were interrupted.
        private SnapShotAction m_lastAction = SnapShotAction.Undo;

        /// <summary>
        /// Starts true, so TakeSnapShot, TakeSnapShotAdd, TakeSnapShotRemove, UndoSnapShot,
        /// RedoSnapShot and doSnapShot do nothing until ResumeTakingSnapShots has been called once.
        /// </summary>
        private bool m_suspendSnapShots = true;

        /// <summary>
        /// Works as a nesting counter: each SuspendTakingSnapShots pushes one entry and each
        /// ResumeTakingSnapShots pops one; recording resumes only when it is empty.
        /// </summary>
        private Stack<string> m_suspendedSnapShots;

        /**
         * \brief There are several snapshots kept in both the undo and redo lists.
         * This property gives the client the ability to determine if there is anything
         * to undo. 
         */
        public Stack<RLSnapShot> UndoSnapShots
        {
            // Returns the live stack itself, so changes made by callers affect the undo history.
            get { return m_snapShots; }
        }

        public Stack<RLSnapShot> RedoSnapShots
        {
            get { return m_redoSnapShots; }
        }

        /// <summary>
        /// True only while applyOperation runs, so snapshots recorded by code reacting to the
        /// applied changes are ignored and do not clear the redo stack.
        /// </summary>
        private bool m_isApplyingSnapShot;

        public Stack<string> SuspendedSnapShots
        {
            get { return m_suspendedSnapShots; }
        }

        /// <summary>
        /// 
        /// The constructor sets up the undo, redo and suspension stacks.
        /// 
        /// </summary>
        public RecycleLibrary()
        {
            m_disableSearchingAnyContents = true;
            m_snapShots = new Stack<RLSnapShot>();
            m_suspendedSnapShots = new Stack<string>();
            m_redoSnapShots = new Stack<RLSnapShot>();
        }

        public void RecycleObject(IGuidComm obj, ICommContext context)
        {
            // The object is detached from its current parent before being placed in the new bin.
            if (obj.Parent != null)
            {
                obj.Parent.Remove(obj);
            }

            RecycleComm recycleBin = new RecycleComm();
            DateTime dt = DateTime.Now;
            // Builds the bin name from local time without zero padding, so month 3 gives "3"
            // rather than "03"; two bins made in the same minute get the same name.
            recycleBin.Name = string.Format("{0}_{1}_{2} {3}:{4}", dt.Year, dt.Month, dt.Day, dt.Hour, dt.Minute);
            recycleBin.Add(obj);
            this.Add(recycleBin, 0);
        }

        /// <summary>
        ///  Retrieve the last snapdata stored. This is used for associating values.
        /// </summary>
        /// <param name="type">The action associated.</param>
        /// <param name="refObj">The reference object to use for paths.</param>
        /// <param name="pathToObj">The path to the object.</param>
        /// <param name="data">The string data to use for the action.</param>
        /// <param name="context">IO Context</param>
        public virtual bool GetLastSnapData(ref SnapShotType type, ref string refObj, ref string pathToObj, ref string virtualParent, ref bool doForBoth, ref string data, ref DateTime time, ref Dictionary<string, Object> propertyInfo, ICommContext context)
        {
            // The type is copied out even when false is returned; the other ref arguments are left
            // as the caller passed them in that case.
            type = m_lastSnap.SnapType;
            if (m_lastSnap.SnapType == SnapShotType.Undefined)
            {
                return false;
            }
            refObj = m_lastSnap.SnapPathReferenceObject;
            pathToObj = m_lastSnap.SnapPathToTarget;
            virtualParent = m_lastSnap.SnapVirtualParent;
            doForBoth = m_lastSnap.SnapDoForBoth;
            data = m_lastSnap.SnapData;
            time = m_lastSnap.SnapTime;
            propertyInfo = m_lastSnap.PropertyInfo;
            return true;
        }

        /// <summary>
        ///  Retrieve the last snapshot stored. This is used for associating values.
        /// </summary>
        /// <param name="context">IO Context</param>
        public virtual RLSnapShot GetLastSnap(ICommContext context)
        {
            return m_lastSnap;
        }

        /// <summary>
        /// Raw mechanism to add a snapshot operation, no CommContext.
        /// </summary>
        public virtual void RawDoSnapShot(SnapShotType type, String refObj, String pathToObj, string virtualParent, bool doForBoth, String data, Dictionary<string, Object> propertyInfo, ICommContext context, UndoReduOperation operation = null)
        {
            // Skipping here also keeps the redo stack from being cleared in the middle of an undo
            // or redo.
            if (m_isApplyingSnapShot)
            {
                // Ignore the reentrant snap shots.
                return;
            }
            m_firstTime = true;
            // The reference object is stored as a GUID string or path that PathComm.FindObject
            // resolves later, so it must still resolve when the snapshot is undone.
            m_snapShots.Push(new RLSnapShot(type, refObj, pathToObj, virtualParent, doForBoth, data, propertyInfo, operation));
            // Recording a new step makes the redo history invalid, so it is dropped.
            m_redoSnapShots.Clear();
        }

        public virtual RLSnapShot RawUndoSnapShot(ICommContext context)
        {
            // An empty history yields a default snapshot and leaves m_lastSnap and m_lastAction
            // unchanged.
            if (m_snapShots.Count == 0)
            {
                return new RLSnapShot();
            }
            // Popped entries are undone, and their inverses go onto the redo stack.
            RLSnapShot next = applyOperation(m_snapShots, m_redoSnapShots, context);
            m_lastAction = SnapShotAction.Undo;
            m_lastSnap = next;
            m_lastUndo = next;
            return next;
        }

        public RLSnapShot RawRedoSnapShot(ICommContext context)
        {
            if (m_redoSnapShots.Count == 0)
            {
                return new RLSnapShot();
            }
            // Same as undo, with the stacks swapped: redone entries' inverses go back onto the
            // undo stack.
            RLSnapShot next = applyOperation(m_redoSnapShots, m_snapShots, context);
            m_lastAction = SnapShotAction.Redo;
            m_lastSnap = next;
            m_lastRedo = next;
            return next;
        }

        private RLSnapShot applyOperation(Stack<RLSnapShot> source, Stack<RLSnapShot> destination, ICommContext context)
        {
            RLSnapShot next = new RLSnapShot();
            List<RLSnapShot> inverses = new List<RLSnapShot>();
            List<RLSnapShot> undoNexts = new List<RLSnapShot>();

            bool success = true;
            // Pops a run of snapshots that share one non-null UndoOperation id. With top A("x"),
            // then B("x"), then C(null), A and B are popped and C stays. A snapshot with a null id
            // is always popped alone.
            do
            {
                next = source.Pop();
                undoNexts.Add(next);
            } while (
                     next.UndoOperation != null &&
                     source.Count > 0 &&
                     source.Peek().UndoOperation == next.UndoOperation
                     );

            m_isApplyingSnapShot = true;
            try
            {
                // Every inverse is captured before any snapshot is applied, so each one holds the
                // state from before this undo or redo.
                foreach (RLSnapShot sp in undoNexts)
                {
                    if (!captureInverse(sp, inverses, context))
                    {
                        success = false;
                    }
                }

                foreach (RLSnapShot sp in undoNexts)
                {
                    // A removal is inverted by the add of what it brought back, known only now.
                    ICommBase restored = doSnapShot(sp, context);
                    // Only Remove, and RemoveVirtual done for both, return a restored object. Its
                    // inverse is an Add or AddVirtual whose path leads from the reference object
                    // to that new child.
                    if (restored != null)
                        inverses.Add(new RLSnapShot(sp.SnapType == SnapShotType.Remove ? SnapShotType.Add : SnapShotType.AddVirtual, sp.SnapPathReferenceObject, PathComm.FindObject(sp.SnapPathReferenceObject, context).GetRelativePath(restored, context), sp.SnapVirtualParent, sp.SnapDoForBoth, sp.SnapData, sp.PropertyInfo) { UndoOperation = sp.UndoOperation });
                }
            }
            catch
            {
                // On the fly UX operations can fail and cause strange things clear data keeps pain from ensueing.
                destination.Clear();
                // The opposite stack has already been cleared, and the exception goes on to the
                // caller; the finally block still resets the reentrancy flag.
                throw;
            }
            finally
            {
                m_isApplyingSnapShot = false;
            }

            // Pushing from the end puts inverses[0] on top. For a group popped as A then B, with
            // no restores, the opposite operation pops A's inverse first.
            if (success)
            {
                for (int i = inverses.Count - 1; i >= 0; i--)
                {
                    destination.Push(inverses[i]);
                }
            }
            else
            {
                // If any snapshot in the group had no inverse, the opposite history is emptied
                // rather than left partial.
                destination.Clear();
            }

            // Returns the last snapshot popped, which is the bottom of the group.
            return next;
        }

        /// <summary>
        /// Builds a StateChange snapshot holding the target's current state, or for an add the
        /// removal of the target with that state; returns false only for snapshot types that
        /// cannot be inverted this way.
        /// </summary>
        private bool captureInverse(RLSnapShot next, List<RLSnapShot> inverses, ICommContext context)
        {
            // reduce code paranoia, most applications check for NULL later and move on.
            ICommBase comm;
            // The target is searched for only when the reference object is an IDocumentComm;
            // otherwise it is treated as not found.
            IDocumentComm root;
            comm = PathComm.FindObject(next.SnapPathReferenceObject, context);
            root = comm is IDocumentComm ? comm.FindObject<IDocumentComm>(next.SnapPathToTarget, context) : null;
            if (root == null)
            {
                //Previous logic aborted this undo when the target was already gone.
                //This prevents later undo steps from running, so treat it as a no-op.
                return true;
            }

            // A removal's inverse, the add of what it brings back, is taken once that is back
            // (applyOperation). A virtual link alone (not done for both) has no inverse, which
            // makes the whole step non-redoable.
            bool add = next.SnapType == SnapShotType.Add || next.SnapType == SnapShotType.AddVirtual && next.SnapDoForBoth;
            // The "&&" binds before "||": RemoveVirtual counts only when done for both. A plain
            // RemoveVirtual falls through to the false branch below, as does AddVirtual not done
            // for both.
            if (next.SnapType == SnapShotType.Remove || next.SnapType == SnapShotType.RemoveVirtual && next.SnapDoForBoth)
            {
                return true;
            }
            // The snapshot types left that reach the return false are the virtual-only links and
            // anything else that is not Add, StateChange or PropertyValueList.
            if (!add && next.SnapType != SnapShotType.StateChange &&
                next.SnapType != SnapShotType.PropertyValueList)
            {
                return false;
            }

            RLSnapShot inverse;
            // For an Add, the inverse is a Remove (or RemoveVirtual) aimed at the added item's
            // parent and carrying its state, which doSnapShot re-adds as a child. For the other
            // types, it is a StateChange on the same target holding the current state.
            inverse = new RLSnapShot(
                !add ? SnapShotType.StateChange : next.SnapType == SnapShotType.Add ? SnapShotType.Remove : SnapShotType.RemoveVirtual,
                next.SnapPathReferenceObject,
                add ? comm.GetRelativePath(root.Parent, context) : next.SnapPathToTarget,
                next.SnapVirtualParent,
                add && next.SnapDoForBoth,
                root.State,
                next.PropertyInfo,
                null);
            // The inverse carries the group id, so the inverses of one group are popped together
            // again.
            inverse.UndoOperation = next.UndoOperation;

            inverses.Add(inverse);
            return true;
        }

        public virtual void ClearAllSnapShots(ICommContext context)
        {
            // The suspension stack and the last-snapshot fields are left unchanged.
            m_snapShots.Clear();
            m_redoSnapShots.Clear();
        }

        public virtual void SuspendTakingSnapShots(ICommContext context)
        {
            m_suspendSnapShots = true;
            // Each call adds one level of suspension, even if recording is already suspended.
            m_suspendedSnapShots.Push("Suspended " + DateTime.Now + ".");
        }

        public virtual void ResumeTakingSnapShots(ICommContext context)
        {
            if (m_suspendedSnapShots.Count > 0)
            {
                m_suspendedSnapShots.Pop();
            }
            // Resuming with nothing left to pop still sets the flag from the count, which turns
            // recording on.
            m_suspendSnapShots = m_suspendedSnapShots.Count > 0;
        }

        public virtual void TakeSnapShot(IDocumentComm refDoc, IDocumentComm relDoc, IDocumentComm virtualParent, Dictionary<string, Object> propertyInfo, ICommContext context, UndoReduOperation operation = null)
        {
            if (m_suspendSnapShots)
            {
                return;
            }
            // Records relDoc's state as it is now, before the change, so undo can assign it back;
            // the flag for both is always false here.
            RawDoSnapShot(SnapShotType.StateChange, refDoc.GUID, refDoc.GetRelativePath(relDoc, context), virtualParent == null ? string.Empty : refDoc.GetRelativePath(virtualParent, context), false, relDoc.State, propertyInfo, context, operation);
        }

        public virtual void TakeSnapShotAdd(IDocumentComm refDoc, IDocumentComm added, IDocumentComm virtualParent, bool addToBoth, Dictionary<string, Object> propertyInfo, ICommContext context)
        {
            // Stores the added document's path and state; an empty virtual parent path makes it a
            // plain Add.
            TakeSnapShotAdd(refDoc.GUID, refDoc.GetRelativePath(added, context), virtualParent == null ? string.Empty : refDoc.GetRelativePath(virtualParent, context), addToBoth, added.State, propertyInfo, context);
        }

        public virtual void TakeSnapShotAdd(string refDoc, string added, string virtualParent, bool addToBoth, string state, Dictionary<string, Object> propertyInfo, ICommContext context)
        {
            if (m_suspendSnapShots)
            {
                return;
            }
            // An empty or null virtual parent selects Add, otherwise AddVirtual; no UndoOperation
            // id is attached.
            RawDoSnapShot(string.IsNullOrEmpty(virtualParent) ? SnapShotType.Add : SnapShotType.AddVirtual, refDoc, added, virtualParent, addToBoth, state, propertyInfo, context, null);
        }

        public virtual void TakeSnapShotRemove(IDocumentComm refDoc, IDocumentComm removed, IDocumentComm virtualParent, bool removeFromBoth, Dictionary<string, Object> propertyInfo, ICommContext context)
        {
            // The snapshot targets the parent, because undoing a removal re-adds the child from
            // its saved state to that parent.
            IContainerComm pc = removed.Parent;
            if (pc == null)
                return;

            string parent = refDoc.GetRelativePath(pc, context);
            string virtParent = virtualParent == null ? string.Empty : refDoc.GetRelativePath(virtualParent, context);

            TakeSnapShotRemove(refDoc.GUID, parent, virtParent, removeFromBoth, removed.State, propertyInfo, context);
        }

        public virtual void TakeSnapShotRemove(string refDoc, string parent, string virtualParent, bool removeFromBoth, string childstate, Dictionary<string, Object> propertyInfo, ICommContext context)
        {
            if (m_suspendSnapShots)
            {
                return;
            }
            // The child's state is stored as the data, which doSnapShot passes to
            // AddChildFromState on undo.
            RawDoSnapShot(string.IsNullOrEmpty(virtualParent) ? SnapShotType.Remove : SnapShotType.RemoveVirtual, refDoc, parent, virtualParent, removeFromBoth, childstate, propertyInfo, context, null);
        }

        public virtual void RedoSnapShot(ICommContext context)
        {
            if (m_suspendSnapShots)
            {
                return;
            }
            RawRedoSnapShot(context);
        }

        public virtual void UndoSnapShot(ICommContext context)
        {
            if (m_suspendSnapShots)
            {
                return;
            }
            RawUndoSnapShot(context);
        }

        protected virtual ICommBase doSnapShot(RLSnapShot next, ICommContext context)
        {
            // While recording is suspended, an undo or redo popped through the Raw methods still
            // moves entries between stacks, but this applies nothing.
            if (m_suspendSnapShots)
            {
                return null;
            }
            ICommBase comm;
            IDocumentComm root;
            comm = PathComm.FindObject(next.SnapPathReferenceObject, context);
            if (!(comm is IDocumentComm))
                return null;

            // Returns null when the target path no longer resolves, so applyOperation adds no
            // restore inverse for it.
            root = comm.FindObject<IDocumentComm>(next.SnapPathToTarget, context);
            if (root == null)
                return null;

            IDocumentComm virtualParentComm = string.IsNullOrEmpty(next.SnapVirtualParent) ? null : comm.FindObject<IDocumentComm>(next.SnapVirtualParent, context);

            string guid = string.Empty;
            ICommBase restored = null;
            switch (next.SnapType)
            {
                case SnapShotType.StateChange:
                    root.State = next.SnapData;
                    break;
                case SnapShotType.Add:
                    // Undoing an add removes the added item from its parent.
                    root.RemoveFromParent();
                    break;
                case SnapShotType.Remove:
                    restored = root.AddChildFromState(next.SnapData, context);
                    break;
                case SnapShotType.AddVirtual:
                    // The data holds what identifies the virtual link to remove; for a snapshot
                    // done for both, the real child is removed as well.
                    root.VirtualRemoveFromParent(next.SnapData, context);
                    if (next.SnapDoForBoth)
                        root.RemoveFromParent();
                    break;
                case SnapShotType.RemoveVirtual:
                    restored = next.SnapDoForBoth ? root.AddChildFromState(next.SnapData, context) : null;
                    // Done for both: re-adds the real child and links its new GUID. Otherwise the
                    // data already holds the GUID to link, and this needs the virtual parent path
                    // to resolve.
                    guid = next.SnapDoForBoth ? (restored as IGuidComm).GUID : next.SnapData;
                    virtualParentComm.VirtualAddChild(guid, context);
                    break;
                case SnapShotType.PropertyValueList:
                    //Apply snapshot field/value pairs.
                    foreach (string pairText in StringUtilities.SplitByCommaEncoded(next.SnapData))
                    {
                        // The data is split into comma-encoded "name=value" entries. For
                        // "A=1,B=2", A gets "1" and B gets "2". The same text is then assigned to
                        // State as well.
                        List<string> pair = StringUtilities.SplitByString(pairText, "=");
                        root.SetPropertyOrAtomValue(pair[0], pair[1]);
                    }
                    root.State = next.SnapData;
                    break;
            }

            // A state brought back (a move undone) reaches no child added or removed: marked here.
            (comm as IRootDocumentComm)?.DocumentHasChanged(context);
            // PostUndo gets the snapshot that was just applied, for both undo and redo.
            root.PostUndo(next, context);
            return restored;
        }

        public virtual void TakeSnapShotAddToRedu(IDocumentComm refDoc, IDocumentComm added, IDocumentComm virtualParent, bool addToBoth, Dictionary<string, Object> propertyInfo, ICommContext context)
        {
            TakeSnapShotAddToRedu(refDoc.GUID, refDoc.GetRelativePath(added, context), virtualParent == null ? string.Empty : refDoc.GetRelativePath(virtualParent, context), addToBoth, added.State, propertyInfo, context);
        }

        public virtual void TakeSnapShotAddToRedu(string refDoc, string added, string virtualParent, bool addToBoth, string state, Dictionary<string, Object> propertyInfo, ICommContext context)
        {
            if (m_suspendSnapShots)
            {
                return;
            }
            RawDoSnapShotToRedu(string.IsNullOrEmpty(virtualParent) ? SnapShotType.Add : SnapShotType.AddVirtual, refDoc, added, virtualParent, addToBoth, state, propertyInfo, context);
        }

        public virtual void RawDoSnapShotToRedu(SnapShotType type, String refObj, String pathToObj, string virtualParent, bool doForBoth, String data, Dictionary<string, Object> propertyInfo, ICommContext context)
        {
            m_firstTime = true;
            // Replaces any earlier value and leaves both stacks unchanged; recording is not
            // skipped while a snapshot is being applied.
            m_currentSnap = new RLSnapShot(type, refObj, pathToObj, virtualParent, doForBoth, data, propertyInfo, null);
        }

        public virtual void TakeSnapShotToRedu(IDocumentComm refDoc, IDocumentComm relDoc, IDocumentComm virtualParent, Dictionary<string, Object> propertyInfo, ICommContext context)
        {
            if (m_suspendSnapShots)
            {
                return;
            }
            // Like TakeSnapShot, but the state goes into m_currentSnap and not onto the undo
            // stack.
            RawDoSnapShotToRedu(SnapShotType.StateChange, refDoc.GUID, refDoc.GetRelativePath(relDoc, context), virtualParent == null ? string.Empty : refDoc.GetRelativePath(virtualParent, context), false, relDoc.State, propertyInfo, context);
        }
    }

    /// <summary>
    /// A value type, so assigning or returning it copies the fields; PropertyInfo is still the same
    /// dictionary object.
    /// </summary>
    public struct RLSnapShot
    {
        public SnapShotType SnapType;
        public string SnapPathReferenceObject;
        public string SnapPathToTarget;
        public string SnapVirtualParent;
        public string SnapData;
        public bool SnapDoForBoth;
        public DateTime SnapTime;
        public Dictionary<string, Object> PropertyInfo;
        public string UndoOperation;

        public RLSnapShot(SnapShotType type, string relObjPath, string relTargetPath, string virtualParent, bool doForBoth, string data, Dictionary<string, Object> props, UndoReduOperation m_operation = null)
        {
            SnapType = type;
            SnapPathReferenceObject = relObjPath;
            SnapPathToTarget = relTargetPath;
            SnapVirtualParent = virtualParent;
            SnapData = data;
            SnapDoForBoth = doForBoth;
            // Every snapshot is stamped with local time when it is constructed.
            SnapTime = DateTime.Now;
            PropertyInfo = props;

            // Snapshots built with the same operation object share its OperationID, which
            // applyOperation uses to undo or redo them as one group.
            if (m_operation != null)
            {
                UndoOperation = m_operation.OperationID;
            }
            else
            {
                UndoOperation = null;
            }
        }
    }
}
