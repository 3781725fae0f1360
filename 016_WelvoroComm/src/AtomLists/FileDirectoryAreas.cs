namespace Welvoro.Comm.AtomLists
{
    /// <summary>
    /// The directory a file grouping places its files under (see FileGroupingComm.GetDirectory).
    /// Package, the default, uses the nearest package's directory.
    /// </summary>
    public enum FileDirectoryAreas
    {
        Package,
        Application,
        Working,
        Manual,
        Libraries,
        ApplicationLibraries,
        Install,
        ReportManual,
        Output,
        LocalReportsSubDirAppended,
        Temporary,
    }
}
