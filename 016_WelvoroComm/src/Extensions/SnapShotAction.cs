/*
 * Snapshot actions; Unknown is 0 and so is the default.
 */
namespace Welvoro.Comm.Extensions
{
    public enum SnapShotAction { Unknown, Undo, Redo }
}
