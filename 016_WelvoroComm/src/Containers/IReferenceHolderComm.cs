/*
 * Declares a document that holds a reference by id, with a ReferenceHolderTypes status, a
 * last-update time and monitoring data kept as strings.
 */
using System;

using Welvoro;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Containers
{
    public interface IReferenceHolderComm : IDocumentComm
    {
        ReferenceHolderTypes ReferenceHolderStatus { get; set; }

        DateTime LastUpdated { get; set; }

        string BuddyId { get; set; }

        string MonitoringProperties { get; set; }

        string MonitoringPropertyVersions { get; set; }

        string HeldReferenceId { get; set; }
    }

    public enum ReferenceHolderTypes
    {
        /// <summary>
        /// First member, so a default status reads as Unknown.
        /// </summary>
        Unknown,
        Concurrent,
        OutOfDate,
        Frozen
    }
}
