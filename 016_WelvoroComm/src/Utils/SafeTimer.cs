#region USINGZ

using System;
using System.Threading;
using System.ComponentModel;
using System.Collections.Specialized;

#endregion

namespace Welvoro.Comm.Utils
{
    /// <summary>
    /// Provides the basic layout/skeleton for an async task with a timer that runs.
    /// </summary>
    public class SafeTimer
    {
        #region SUPPORTING TYPEZ

        /// <summary>
        /// Called for a particular time period - this is the work method supplied to the timer.
        /// </summary>		
        protected delegate void SafeTimerWorkerEventHandler(int delay, AsyncOperation asyncOp);

        #endregion

        #region PROPERTIEZ & FIELDZ

        /// <summary>
        /// Lookup table for user state (taskId) to internal lifetime tracking objects.
        /// </summary>
        protected HybridDictionary m_userStateToLifetime = new HybridDictionary();

        /// <summary>
        /// Event to subscribe to when you need to update the timer.
        /// Note, the timer is tracked over one worker task-solution, in the event that multiple
        /// are passed in, this is basically useless/undefined as to which is called.
        /// </summary>
        public event SafeTimerUpdateEventHandler TimerUpdate;

        /// <summary>
        /// Cross thread task of the timer.
        /// </summary>
        protected SendOrPostCallback onSafeTimerUpdateDelegate;

        private bool m_paused;
        private bool m_done;
        private int m_delay;
        private int m_count;
        private bool m_permanentlyDisabled;

        #endregion

        #region CONSTRUCTION

        /// <summary>
        /// Constructor initialises the update timer task.
        /// </summary>
        public SafeTimer()
        {
            onSafeTimerUpdateDelegate = new SendOrPostCallback(timerUpdate);
        }

        #endregion

        #region UTILITIEZ

        /// <summary>
        /// Starts a timer loop on a thread-pool thread. The id must not already be running; the
        /// AsyncOperation it creates captures the caller's synchronisation context so ticks are
        /// raised on the calling thread.
        /// </summary>
        public void DoWork(int delay, object id)
        {
            AsyncOperation asyncOp = AsyncOperationManager.CreateOperation(id);
            lock (m_userStateToLifetime.SyncRoot)
            {
                // A duplicate id throws, so a running task must be cancelled or paused before the
                // same id is reused.
                if (m_userStateToLifetime.Contains(id))
                {
                    throw new ArgumentException("Task ID parameter must be unique", "taskId");
                }

                m_userStateToLifetime[id] = asyncOp;
            }
            // BeginInvoke on a delegate runs calculateWorker asynchronously on the .NET Framework;
            // no callback is given, so completion is never observed.
            SafeTimerWorkerEventHandler workerDelegate = calculateWorker;
            workerDelegate.BeginInvoke(delay, asyncOp, null, null);
        }

        /// <summary>
        /// Cancels a task if it is currently running.
        /// </summary>
        public void CancelAsync(object taskId)
        {
            // Removing the id ends the worker loop after its current sleep, as the entry is no
            // longer that loop's own operation.
            if (m_userStateToLifetime[taskId] is AsyncOperation)
            {
                lock (m_userStateToLifetime.SyncRoot)
                {
                    m_userStateToLifetime.Remove(taskId);
                }
            }

            // Clearing the pause lets ticks from any later DoWork reach subscribers.
            m_paused = false;
        }

        /// <summary>
        /// Pauses a task, meaning you can restart the timer without it *having* to know
        /// how long to run for.
        /// </summary>
        public void PauseAsync(object taskId)
        {
            if (m_userStateToLifetime[taskId] is AsyncOperation)
            {
                lock (m_userStateToLifetime.SyncRoot)
                {
                    m_userStateToLifetime.Remove(taskId);
                }
            }

            // While paused, onTimerUpdate drops any ticks already posted, and RestartAsync is
            // allowed to start a new loop.
            m_paused = true;
        }

        /// <summary>
        /// Starts a previously run and paused task.
        /// </summary>
        public void RestartAsync(int delay, object taskId)
        {
            // Restart is ignored unless PauseAsync ran before; m_count is not reset, so tick
            // numbers continue from where they stopped.
            if (m_paused)
            {
                DoWork(delay, taskId);
                m_paused = false;
            }
        }

        /// <summary>
        /// Basic worker method for timer.
        /// </summary>
        protected virtual void doWork(int delay, AsyncOperation asyncOp)
        {
            while (m_userStateToLifetime[asyncOp.UserSuppliedState] == asyncOp && !m_permanentlyDisabled)
            {
                // The tick counter is shared across all tasks on this instance and is raised on
                // the worker thread.
                ProgressChangedEventArgs eventArgs = new ProgressChangedEventArgs(++m_count, asyncOp.UserSuppliedState);
                // Post marshals the tick to the captured context instead of calling subscribers on
                // the worker thread.
                asyncOp.Post(new SendOrPostCallback(timerUpdate), eventArgs);
                Thread.Sleep(delay);
            }
        }

        /// <summary>
        /// Disables running in the future.
        /// </summary>
        protected void cripple(AsyncOperation asyncOp)
        {
            m_userStateToLifetime.Remove(asyncOp.UserSuppliedState);
            // Once set, every loop stops and no later DoWork can tick.
            m_permanentlyDisabled = true;
        }

        /// <summary>
        /// Utility method for determining if a task has been cancelled.
        /// </summary>
        protected bool isTaskCancelled(object taskId)
        {
            return !m_userStateToLifetime.Contains(taskId);
        }

        /// <summary>
        /// Runs the worker and removes the task once it has stopped.
        /// </summary>
        private void calculateWorker(int delay, AsyncOperation asyncOp)
        {
            doWork(delay, asyncOp);

            // The only way we get here is if the user canceled our
            // asynchronous task.  In that case, we need to remove
            // the object (user state) from our list of outstanding
            // tasks.  Otherwise, AsyncOperationManager would expect
            // us to call PostOperationCompleted.

            lock (m_userStateToLifetime.SyncRoot)
            {
                if (m_userStateToLifetime[asyncOp.UserSuppliedState] == asyncOp)
                {
                    m_userStateToLifetime.Remove(asyncOp.UserSuppliedState);
                }
            }
        }

        /// <summary>
        /// Handles updating the timer.
        /// </summary>
        private void timerUpdate(object operationState)
        {
            ProgressChangedEventArgs arg = operationState as ProgressChangedEventArgs;
            onTimerUpdate(arg);
        }


        /// <summary>
        /// Raises the timer update event unless the timer is paused.
        /// </summary>
        protected void onTimerUpdate(ProgressChangedEventArgs e)
        {
            // Checks the pause flag on the receiving thread, so ticks queued before a pause are
            // suppressed.
            if (TimerUpdate != null && !m_paused)
            {
                TimerUpdate(this, e);
            }
        }

        #endregion
    }

    #region DELEGATEZ

    /// <summary>
    /// Called to update a timer.
    /// </summary>
    public delegate void SafeTimerUpdateEventHandler(object sender, ProgressChangedEventArgs e);

    #endregion
}
