/*
 * Delegates for calculation completion and progress events, plus enumerations for document state,
 * update preference, application lifecycle state, editor handling hints, and resource type and
 * storage.
 */
#region Using Declaration

using System;
using System.Security.Permissions;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
#endregion

namespace Welvoro.Comm.Containers
{
    #region Delegates

    /// <summary>
    /// Both delegates follow the object-sender-plus-event-args shape used by .NET events.
    /// </summary>
    public delegate void CalculationCompletedEventHandler(object sender, CalculationCompletedEventArgs e);
    public delegate void CalculationProgressChangedEventHandler(object sender, CalculationProgressChangedEventArgs e);

    #endregion
    
    

    #region DocumentStateTypes
    /// <summary>
    /// Unknown is 0, which is also the default value of a DocumentStateTypes field.
    /// </summary>
    public enum DocumentStateTypes
    {
        Unknown,
        Good,
        FailedValidation,
        ScheduledForDeletion,
        Error,
        Archive
    }
    #endregion

    #region DocumentUpdatePreferenceType
    /// <summary>
    /// NoUpdates is 0, so an unset preference reads as NoUpdates.
    /// </summary>
    public enum DocumentUpdatePreferenceType
    {
        NoUpdates,
        UpdateAll,
        UpdateMajorVersionOnly,
        UpdateMajorOrMinorVersionOnly
    }
    #endregion

    #region ApplicationStateType
    /// <summary>
    /// Unknown is 0, so a defaulted ApplicationStateType field reads Unknown rather than Running.
    /// </summary>
    public enum ApplicationStateType
    {
        Unknown,
        Running,
        PreInitializingApplication,
        InitializingApplication,
        InitializingApplicationEnding,
        InitializingSystems,
        InitializingSystemsEnding,
        BuildingSystems,
        PrepareToBuildSystems,
        EngagingPlugins,
        Updating,
        Playing,
        Closing,
        Disabled,
        Error
    }
    #endregion

    #region EditorHandlingHintType
    /// <summary>
    /// Here DefaultHandling is 0 rather than Unknown, so a default-initialized field reads
    /// DefaultHandling.
    /// </summary>
    public enum EditorHandlingHintType
    {
        DefaultHandling,
        Unknown,
        CopyAll,
        CopyFromStr,
        SkipDocumentContainers,
        SpecifiedPropertiesOnly,
        PropertyHandlingProxy,
        MinimalProperties,
        MinimalPropertiesAndReadOnly,
        NameOnlyAndReadOnly,
        CustomHandling
    }
    #endregion

    #region GeneralResourceTypes
    /// <summary>
    /// There is no Unknown member, so default(GeneralResourceTypes) is Icon, and in the next enum
    /// default(GeneralResourceStore) is Assembly.
    /// </summary>
    public enum GeneralResourceTypes
    {
        Icon,
        Image,
        Text,
        Zip,
        Script,
        Binary
    }
    #endregion

    #region GeneralResourceStore
    public enum GeneralResourceStore
    {
        Assembly,
        Disk,
        Memory,
        Database
    }
    #endregion

    
}
