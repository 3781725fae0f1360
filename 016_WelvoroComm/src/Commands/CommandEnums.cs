/*
 * Enumerations for command dispatch modes, object search modes, selection actions, and the status
 * steps of save, open, import and macro operations.
 */
namespace Welvoro.Comm.Commands
{
    using System.Security.Permissions;
    using Welvoro.Comm.Containers;

    /// <summary>
    /// How a command is sent: to all listeners, to named groups, to a specific target, or to its
    /// targets without being passed on to the sender's parent (Isolated).
    /// </summary>
    public enum CommandMode
    {
        Broadcast,
        Groups,
        Targeted,
        Isolated
    }

    #region ObjectSearchType
    /// <summary>
    /// Search kinds come as single-result and multiple-result pairs, and the XPath forms split
    /// further by whether they yield objects or strings.
    /// </summary>
    public enum ObjectSearchType
    {
        StandardSingle,
        StandardMultiple,
        NamePath,
        IndexPath,
        XPathSingle,
        XPathMultiple,
        XPathSingleObject,
        XPathMultipleObject,
        XPathSingleString,
        XPathMultipleString
    }
    #endregion

    #region SaveStatus
    /// <summary>
    /// Idle is 0, so a defaulted SaveStatus field reads Idle; DebugStatus1 through DebugStatus9
    /// take the values 7 through 15.
    /// </summary>
    public enum SaveStatus
    {
        Idle,
        SaveStart,
        SaveEnd,
        SaveFailed,
        SaveSuccess,
        PromptForFilename,
        CleanUpReports,
        DebugStatus1,
        DebugStatus2,
        DebugStatus3,
        DebugStatus4,
        DebugStatus5,
        DebugStatus6,
        DebugStatus7,
        DebugStatus8,
        DebugStatus9
    }
    #endregion

    #region OpenStatus
    /// <summary>
    /// OpenStatus, ImportTableStatus and MacroEventStatus share one layout: Idle 0, start 1, end 2,
    /// failed 3 and success 4. Their numeric values therefore line up across all three.
    /// </summary>
    public enum OpenStatus
    {
        Idle,
        OpenStart,
        OpenEnd,
        OpenFailed,
        OpenSuccess
    }
    #endregion

    #region ImportTableStatus
    public enum ImportTableStatus
    {
        Idle,
        ImportStart,
        ImportEnd,
        ImportFailed,
        ImportSuccess
    }
    #endregion

    #region SelectionActionType
    /// <summary>
    /// DeselectAll is 0, so default(SelectionActionType) is DeselectAll.
    /// </summary>
    public enum SelectionActionType
    {
        DeselectAll,
        SelectAll,
        Select,
        Deselect
    }
    #endregion

    #region MacroEventStatus
    public enum MacroEventStatus
    {
        Idle,
        MacroStart,
        MacroEnd,
        MacroFailed,
        MacroSuccess
    }
    #endregion
}
