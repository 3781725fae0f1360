/*
 * Undoes the latest recycle-library snapshot when run. The undo is bracketed with long-operation
 * events, and HasPerformedUndo records whether the last handled run finished its undo.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using System.ComponentModel;

namespace Welvoro.Comm.Commands
{
    public class UndoCommand:ModelCommand
    {
        private bool m_hasPerformedUndo;
        private bool m_isBeingHandled;

        [StateProperty(FieldTypes.Text)]
        [Category("UndoCommand")]
        [Description("The type to base data on.")]
        public bool HasPerformedUndo
        {
            get { return m_hasPerformedUndo; }
            set { m_hasPerformedUndo = value; }
        }
        public UndoCommand()
        {
            CommandKey = "UndoCommand";
            m_dataArgPropertyNames = "TargetPaths,HasPerformedUndo";
        }




        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            // The flag skips re-entrant runs raised while an undo is in progress. It is reset
            // even if UndoSnapShot throws, so later undos still run.
            if (!m_isBeingHandled)
            {
                fireStartLongOperationEvent(args.Context);
                m_isBeingHandled = true;
                try
                {
                    // Cleared first, so if UndoSnapShot throws the flag stays false; it becomes
                    // true only after a completed undo.
                    HasPerformedUndo = false;
                    args.Context.CurrentApplication.GetRecycleLibrary().UndoSnapShot(args.Context);
                    HasPerformedUndo = true;
                }
                finally
                {
                    m_isBeingHandled = false;
                    fireEndLongOperationEvent(args.Context);
                }
            }
        }
    }
}
