namespace Welvoro.CoolSimRSFLib
{
    /// <summary>
    /// The job status codes of the simulation services (status.log), as the callers compare them.
    /// </summary>
    public enum PlatformStatus
    {
        /// <summary>The job finished.</summary>
        Success = 1,
        /// <summary>The job is still running.</summary>
        IncompleteJob = -1,
        /// <summary>The job failed or was cancelled.</summary>
        FailedToUpdateStatus = 0,
        /// <summary>The service answered, but not with a status (see PlatformDesktop.NoAnswer).</summary>
        CommunicationError = -101
    }
}
