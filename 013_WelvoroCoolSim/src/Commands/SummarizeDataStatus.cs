/*
 * Names the stages a data summary reports, each numbered explicitly, from Initializing at 0 to
 * DependencySystem at 26.
 */
using System;

namespace Welvoro.CoolSim.Commands
{
    /// <summary>
    /// The values run from 0 to 26 with no gaps. Casting any other integer to this enum still
    /// succeeds but produces a value with no named member.
    /// </summary>
    public enum SummarizeDataStatus
    {
        Initializing = 0,
        SavingApplicationState = 1,
        Application = 2,
        Environment = 3,
        Directories = 4,
        CommandLineArgs = 5,
        RecursiveDocumentSummary = 6,
        RecursiveBrowserSummary = 7,
        Plugins = 8,
        Preferences = 9,
        Systems = 10,
        ApplicationLibraries = 11,
        Databases = 12,
        Packages = 13,
        Recycling = 14,
        Attention = 15,
        Workflows = 16,
        ObjectCache = 17,
        ExecutionContainers = 18,
        Tasks = 19,
        Graphics = 20,
        Shells = 21,
        Units = 22,
        AllAvailableCommObjects = 23,
        Dialogs = 24,
        DataSystem = 25,
        DependencySystem = 26
    }
}
