/*
 * Runs a geometry document's RefreshGeometry on a worker thread inside its own graphics
 * application, forwarding the application's reporter progress to the thread's progress updates.
 * doWork subscribes to the reporter, refreshes the geometry and unsubscribes in finally.
 * finalizeOnThread then closes the application and clears the shared fields that the handler
 * reads.
 */
using System;
using System.ComponentModel;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Containers;
using Welvoro.Graphics.Web;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Graphics.Extensions
{
    public class CalculateGeometryComm : ThreadComm
    {
        private IGeometryDocument m_data = null;
        private GraphicsThreadApplicationComm m_app = null;
        /// <summary>
        /// Set by doWork and read by the reporter handler, both to check for cancellation and to
        /// address the progress updates.
        /// </summary>
        private AsyncOperation m_userState = null;
        private string m_error;

        public CalculateGeometryComm()
        {
            m_error = string.Empty;
        }

        protected override void doWork(IContainerComm data, AsyncOperation asyncOp)
        {
            m_data = (IGeometryDocument)data;
            // A task cancelled before it starts returns here, leaving m_app null for
            // finalizeOnThread.
            if (isTaskCancelled(asyncOp.UserSuppliedState))
                return;
  
            m_app = new GraphicsThreadApplicationComm(this.GUID);
               
            Base.IReporter reporter = m_app.Session.Reporter;
            reporter.OnReporterUpdate += new ReporterUpdate(CalculateGeometryComm_OnReporterUpdate);

            try
            {
                m_userState = asyncOp;
                if (!isTaskCancelled(asyncOp.UserSuppliedState))
                {
                    m_data.RefreshGeometry(m_app.Session.CurrentContext);
                }
            }
            catch (System.Exception e)
            {
                m_error = e.Message;
                // On failure, progress is reported at the full scale of 100000 together with the
                // exception message.
                this.progressUpdate(m_data, 100000, m_error, m_userState);
            }
            finally
            {
                // A new delegate for the same method and target is equal to the subscribed one, so
                // this removes it.
                reporter.OnReporterUpdate -= new ReporterUpdate(CalculateGeometryComm_OnReporterUpdate);
            }
        }

        /// <summary>
        /// Runs after doWork and closes m_app only when it exists, since doWork creates it only
        /// when the task was not already cancelled.
        /// </summary>
        protected override void finalizeOnThread(IContainerComm data, AsyncOperation asyncOp)
        {
            if (m_app != null)
                m_app.CloseOut(m_app.Session.CurrentContext);
            m_data = null;
            m_app = null;
            m_userState = null;
        }

        private void CalculateGeometryComm_OnReporterUpdate(string id)
        {
            if (!isTaskCancelled(m_userState.UserSuppliedState))
            {
                Base.IReporter reporter = m_app.Session.Reporter;
                // Scales the percentage by 1000, so 42 becomes 42000; m_error is sent once and
                // then cleared.
                progressUpdate(m_data, (int)((reporter.PercentValue * 100000) / 100), m_error, m_userState);
                m_error = string.Empty;
            }
        }      

    }
}
