/*
 * Runs IThreadComm workers keyed by their GUID and turns their progress and completion events into
 * reporter updates and command events. Before starting a worker, AddAndRun records the worker and
 * the reporter's current percent value and end, and passes the GUID as the user state. That GUID
 * comes back on every event and is the key into all four maps. Progress is rescaled into the
 * recorded span and written to the parent application's session reporter. Completion sends a
 * targeted "TaskCompleted" command and drops the worker from m_threadWorkers. JoinThread and
 * JoinAllThreads busy-wait on IsRunning, and Stop cancels one worker or all of them.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using Welvoro.Comm.Base;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;


namespace Welvoro.Comm.Containers
{
	/// <summary>
    /// This Comm runs worker threads and reports their progress.
	/// </summary>
	public class ThreadHandlerComm : DocumentComm, IThreadHandlerComm
    {
        /// <summary>
        /// Upper end of the raw progress scale that workers report on; interpolation treats 0 to
        /// this value as the worker's full range.
        /// </summary>
        public const int c_threadMaxPercentSize = 100000;

        private Dictionary<string, IThreadComm> m_threadWorkers;
        /// <summary>
        /// Per-worker progress span, keyed by GUID. Start and end are the reporter's PercentValue
        /// and PercentEnd at the moment the worker was added.
        /// </summary>
        private Dictionary<string, double> m_threadProgressPercent;
        private Dictionary<string, double> m_threadProgressEnd;
        private Dictionary<string, double> m_threadProgressStart;

        private List<string> m_errors;

	    public ThreadHandlerComm()
		{
            m_threadWorkers = new Dictionary<string, IThreadComm>();
            m_threadProgressPercent = new Dictionary<string, double>();
            m_threadProgressEnd = new Dictionary<string, double>();
            m_threadProgressStart = new Dictionary<string, double>();
            m_errors = new List<string>();
        }

        public void StopAll()
        {
            this.Stop(string.Empty);
        }

        /// <summary>
        /// True while any worker added by AddAndRun has not yet completed. It counts map entries
        /// and does not ask the workers whether they are running.
        /// </summary>
        public virtual bool HasRunningThreads()
        {
            if(m_threadWorkers.Count > 0)
            {
                return true;
            }

            return false;
        }

        public virtual void JoinAllThreads()
        {
            // Blocks the calling thread until each worker stops running; the ids are copied first,
            // since a worker that completes meanwhile leaves the map.
            List<string> ids;
            lock (m_threadWorkers)
            {
                ids = new List<string>(m_threadWorkers.Keys);
            }
            foreach (string id in ids)
            {
                this.JoinThread(id);
            }
        }

        public virtual void JoinThread(string id)
        {
            IThreadComm worker;
            // Only the lookup is locked, so the completion handler can remove the entry while this
            // thread waits.
            lock (m_threadWorkers)
            {
                if (!m_threadWorkers.TryGetValue(id, out worker))
                {
                    return;
                }
            }
            // Spins on the calling thread with no timeout and returns only once the worker reports
            // it is no longer running.
            while (worker.IsRunning())
            {
                Thread.SpinWait(1);
            }
        }

        /// <summary>
        /// A null or empty id cancels every registered worker; otherwise only the worker whose GUID
        /// matches. The key is passed as the cancel token, matching the user state given at start.
        /// </summary>
        public void Stop(string id)
        {
            foreach (string key in m_threadWorkers.Keys)
            {
                if (string.IsNullOrEmpty(id) || key == id)
                {
                    m_threadWorkers[key].CancelAsync(key);                    
                }
            }
        }

        public void AddAndRun(IThreadComm thread, IContainerComm data, ICommContext context)
        {
            // Entries are recorded before the worker starts, so events raised at once find their
            // GUID in the maps. Adding the same GUID again overwrites the earlier entries.
            m_threadWorkers[thread.GUID] = thread;
            m_threadProgressPercent[thread.GUID] = context.CurrentReporter.PercentValue;
            m_threadProgressStart[thread.GUID] = context.CurrentReporter.PercentValue;
            m_threadProgressEnd[thread.GUID] = context.CurrentReporter.PercentEnd;
            thread.CalculationCompleted += thread_CalculationCompleted;
            thread.CalculationProgressChanged += thread_CalculationProgressChanged;

            thread.CalculationWorkerAsync(data, thread.GUID);
        }

        private void thread_CalculationProgressChanged (object sender, CalculationProgressChangedEventArgs e)
        {
            int value = e.ProgressPercentage;
            string guid = (string)e.UserState;

            // Progress is only reported when this handler sits directly under an application comm;
            // otherwise the event is dropped.
            if(Parent is IApplicationComm)
            {
                IApplicationComm applicationComm = (IApplicationComm)Parent;

                // Passes the raw value with the 0 to c_threadMaxPercentSize range and this
                // worker's recorded start and end, and writes the result to the session reporter.
                double newValue = NumericUtilities.Interpolate((double)value, 0.0, ThreadHandlerComm.c_threadMaxPercentSize, m_threadProgressStart[guid], m_threadProgressEnd[guid]);

                applicationComm.Session.Reporter.PercentValue = newValue;

                // An error string on a progress event is logged as a warning, but only if the
                // application holds a "Messages" library.
                if(applicationComm.Contains("Messages") && string.IsNullOrEmpty(e.Error) == false)
                {
                    ((MessageLibrary)applicationComm["Messages"]).AddWarning("Task Reported Errors", e.Error, applicationComm.Session.CurrentContext);
                }
            }
        }

        private void thread_CalculationCompleted(object sender, CalculationCompletedEventArgs completionArgs)
        {
            Dictionary<string, object> dataReturn = new Dictionary<string, object>();
            // TaskId is the worker's GUID. GivenId is the data's GUID when the data has one,
            // otherwise its name, and it also forms the event target.
            dataReturn["TaskId"] = (string)completionArgs.UserState;
            if (completionArgs.Data is IGuidComm)
            {
                dataReturn["GivenId"] = ((IGuidComm)completionArgs.Data).GUID;
            }
            else
            {
                dataReturn["GivenId"] = completionArgs.Data.Name;
            }
            dataReturn["Cancelled"] = completionArgs.Cancelled;
            if (completionArgs.Error != null)
            {
                dataReturn["ErrorString"] = completionArgs.Error.InnerException.Message;
                dataReturn["RawError"] = completionArgs.Error;
            }

            CommandEventArgs commArgs = new CommandEventArgs("TaskCompleted", CommUtilities.BuildTarget(this, dataReturn["GivenId"]?.ToString() + ".TaskCompleted", this.CurrentContext), this.CurrentContext, dataReturn, "", CommandMode.Targeted);
            commArgs.Context.CurrentApplication.Session.Commands.SendCommandEvent(this, commArgs);

            // Removal follows the event, so receivers of TaskCompleted still see this worker
            // counted by HasRunningThreads.
            lock (m_threadWorkers)
            {
                m_threadWorkers.Remove((string)completionArgs.UserState);
            }
            // After a cancellation that leaves no workers registered, the application's reporter
            // is reset.
            if (completionArgs.Cancelled == true && !this.HasRunningThreads() && Parent is IApplicationComm)
            {
                ((IApplicationComm)Parent).Session.Reporter.ResetAll();
            }
        }

    }
}
