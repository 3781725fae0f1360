using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Threading;
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;


namespace Welvoro.Comm.Containers
{
    public class ThreadComm : GuidComm,IThreadComm
    {
        protected SendOrPostCallback onProgressChangedDelegate;
        protected SendOrPostCallback onCompletedDelegate;
        protected bool m_isRunning = false;

        /// <summary>
        /// Event Handler for CalculationCompleted
        /// </summary>
        public event CalculationCompletedEventHandler CalculationCompleted;
        /// <summary>
        /// Event Handler for CalculationProgressChanged
        /// </summary>
        public event CalculationProgressChangedEventHandler CalculationProgressChanged;

        protected HybridDictionary m_userStateToLifetime = new HybridDictionary();

        private readonly object joinLock = new object();

        protected delegate void WorkerEventHandler(IContainerComm data, AsyncOperation asyncOp);

        public ThreadComm(): base()
        {
            initializeDelegates();
        }

        public bool IsRunning()
        {
            return m_isRunning;

        }

        /// <summary>
        /// Initialize async delegate functions
        /// </summary>
        protected virtual void initializeDelegates()
        {
            onProgressChangedDelegate =
                new SendOrPostCallback(reportCalculationProgressChanged);

            onCompletedDelegate =
                new SendOrPostCallback(reportCalculationCompleted);
        }


        /// <summary>
        /// Raise the calculation completed event
        /// </summary>
        /// <param name="operationState"></param>
        private void reportCalculationCompleted(object operationState)
        {
            CalculationCompletedEventArgs e =
                operationState as CalculationCompletedEventArgs;

            onCalculationCompleted(e);
        }

        /// <summary>
        /// Raise the calculation progress changed event
        /// </summary>
        /// <param name="state"></param>
        private void reportCalculationProgressChanged(object state)
        {
            CalculationProgressChangedEventArgs e =
                state as CalculationProgressChangedEventArgs;

            onCalculationProgressChanged(e);

        }


        /// <summary>
        /// Raises the <see cref="CalculationCompleted"/> event. 
        /// </summary>
        protected void onCalculationCompleted(CalculationCompletedEventArgs e)
        {
            if (CalculationCompleted != null)
            {
                CalculationCompleted(this, e);
            }
        }

        /// <summary>
        /// Raises the <see cref="CalculationProgressChanged"/> event. 
        /// </summary>
        protected void onCalculationProgressChanged(CalculationProgressChangedEventArgs e)
        {
            if (CalculationProgressChanged != null)
            {
                CalculationProgressChanged(this, e);
            }
        }


        /// <summary>
        /// Calculate worker in asynchronous manner
        /// </summary>
        public virtual void CalculationWorkerAsync(IContainerComm data, object taskId)
        {

            // Create an AsyncOperation for taskId.
            AsyncOperation asyncOp = AsyncOperationManager.CreateOperation(taskId);

            // Multiple threads will access the task dictionary,
            // so it must be locked to serialize access.
            lock (m_userStateToLifetime.SyncRoot)
            {
                if (m_userStateToLifetime.Contains(taskId))
                {
                    throw new ArgumentException(
                        "Task ID parameter must be unique", "taskId");
                }

                m_userStateToLifetime[taskId] = asyncOp;
            }

            // Start the asynchronous operation.
            WorkerEventHandler workerDelegate = new WorkerEventHandler(calculateWorker);
            m_isRunning = true;
            workerDelegate.BeginInvoke(data, asyncOp, null, null);
        }


        /// <summary>
        /// Utility method used to determine if a task has been cancelled
        /// </summary>
        protected bool isTaskCancelled(object taskId)
        {
            return (m_userStateToLifetime[taskId] == null);
        }

        public void Join(object taskId)
        {
            AsyncOperation asyncOp = m_userStateToLifetime[taskId] as AsyncOperation;
            if (asyncOp == null)
                return;
            while (!isTaskCancelled(asyncOp.UserSuppliedState))
            {
                Thread.SpinWait(1000);
                lock (joinLock)
                {
                    Monitor.Wait(joinLock, 100);
                }
            }
        }

        /// <summary>
        /// Stop the asynchronous operation
        /// </summary>
        public void CancelAsync(object taskId)
        {
            AsyncOperation asyncOp = m_userStateToLifetime[taskId] as AsyncOperation;
            if (asyncOp != null)
            {
                lock (m_userStateToLifetime.SyncRoot)
                {
                    m_userStateToLifetime.Remove(taskId);
                }
            }
        }


        /// <summary>
        /// Calculate worker in non-UI manner for asynchronous operation
        /// </summary>
        private void calculateWorker(IContainerComm data, AsyncOperation asyncOp)
        {
            Exception ex = null;

            if (!isTaskCancelled(asyncOp.UserSuppliedState))
            {
                try
                {
                    doWork(data, asyncOp);

                }
                catch (Exception e)
                {
                    ex = new ThreadCommException("Thread: " + ToString(), e);

                }
            }


            // End the task. The asyncOp object is responsible
            // for marshaling the call.

            completionMethod(data, ex, isTaskCancelled(asyncOp.UserSuppliedState), asyncOp);
            finalizeOnThread(data, asyncOp);


        }

        protected virtual void finalizeOnThread(IContainerComm data, AsyncOperation asyncOp)
        {

        }

        /// <summary>
        /// Calculate worker method. Do the main work of method in doWork
        /// </summary>
        protected virtual void doWork(IContainerComm data, AsyncOperation asyncOp)
        {

            // Do work here until its complete
            while (!isTaskCancelled(asyncOp.UserSuppliedState))
            {
                Thread.Sleep(500);
            }

        }


        /// <summary>
        /// Progress Changed event is raised using this delegate
        /// </summary>

        protected virtual void progressUpdate(IContainerComm data, int percent, string error, AsyncOperation asyncOp)
        {
            // Package the results of the progress update.
            ProgressChangedEventArgs e = null;


            e = new CalculationProgressChangedEventArgs(
                 data, percent, error, asyncOp.UserSuppliedState);


            asyncOp.Post(onProgressChangedDelegate, e);
            lock (joinLock)
            {
                Monitor.PulseAll(joinLock);
            }
            Thread.Sleep(0);// this gives the host control to fire event.
        }

        /// <summary>
        /// Calculate worker completed method is called using this
        /// </summary>

        protected virtual void completionMethod(IContainerComm data,
            Exception exception, bool canceled, AsyncOperation asyncOp)
        {
            // If the task was completed, 
            // remove the task from   
            // .the task dictionary.
            // Note that AsyncOperation.OperationCompleted marshals its  
            // call to the correct place for the current synchronization 
            // context.
            if (!canceled)
            {
                lock (m_userStateToLifetime.SyncRoot)
                {
                    m_userStateToLifetime.Remove(asyncOp.UserSuppliedState);
                }
            }

            CalculationCompletedEventArgs e =
              new CalculationCompletedEventArgs(data,
                  exception,
                  canceled,
                  asyncOp.UserSuppliedState);

            asyncOp.PostOperationCompleted(onCompletedDelegate, e);
            lock (joinLock)
            {
                Monitor.PulseAll(joinLock);
            }
            m_isRunning = false;

            // Note that after the call to OperationCompleted, 
            // the work item is grounded and must stop.

        }
    }

    public class ThreadCommException : Exception
    {
        public ThreadCommException(string msg, Exception inner) : base(msg, inner) { }
    }
}
