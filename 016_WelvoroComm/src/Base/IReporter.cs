/*
 * Progress-reporting contract built on the container contract. It tracks a percent value across
 * nested levels that are pushed and popped, and declares an update event carrying an id string.
 */
namespace Welvoro.Comm.Base
{
    #region Using Declarations

    using System;
    using System.Security.Permissions;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Utils;

    #endregion

    #region Delegates
    public delegate void ReporterUpdate(string id);
    #endregion

    public interface IReporter : IContainerComm
    {
        double PercentValue { get; set; }
        double Width { get; set; }
        double PercentEnd { get; set; }
        
        String Id { get; set; }
        double IncrementBy { get; set; }

        #region Events
        event ReporterUpdate OnReporterUpdate;
        #endregion

        
        # region Public Methods

            void Increment();

            void ResetAll();

            /// <summary>
            /// PushLevel takes a percentage and PopLevel takes nothing, so the two come as a pair;
            /// CanPushLevel returns a bool that can be checked before pushing.
            /// </summary>
            void PushLevel(double percentage);
            void PopLevel();

            void PushNumChildren(long numChildren);
            bool CanPushLevel();

            void NextChild();

            long GetCurrentDepth();
        # endregion

    }
}
