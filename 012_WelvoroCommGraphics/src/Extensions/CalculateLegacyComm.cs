/*
 * Builds a geometry document from its legacy data on a worker thread. doWork creates a private
 * graphics application, forwards its reporter progress and attaches a new WebGraphicsEngine to the
 * document. It then runs CreateFromLegacy and detaches the engine again. finalizeOnThread closes
 * the application and clears the fields that the progress handler reads.
 */
using System;
using System.ComponentModel;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Graphics.Interfaces;
using Welvoro.Graphics.Web;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Graphics.Extensions
{
    public class CalculateLegacyComm : ThreadComm
    {
        private IGeometryDocument m_data = null;
        private GraphicsThreadApplicationComm m_app = null;
        private AsyncOperation m_userState = null;
        private string m_error;

        public CalculateLegacyComm()
        {
            m_error = string.Empty;
        }

        /// <summary>
        /// Closes m_app only when it exists, since doWork creates it only when the task was not
        /// already cancelled.
        /// </summary>
        protected override void finalizeOnThread(IContainerComm data, AsyncOperation asyncOp)
        {
            if (m_app != null)
                m_app.CloseOut(m_app.Session.CurrentContext);
            m_data = null;
            m_app = null;
            m_userState = null;
        }

        protected override void doWork(IContainerComm data, AsyncOperation asyncOp)
        {
            m_data = (IGeometryDocument)data;
            try
            {
                if (!isTaskCancelled(asyncOp.UserSuppliedState))
                {
                    m_app = new GraphicsThreadApplicationComm(this.GUID);

                    m_userState = asyncOp;
                    Welvoro.Comm.Base.IReporter reporter = m_app.Session.Reporter;
                    reporter.OnReporterUpdate += new ReporterUpdate(CalculateGeometryComm_OnReporterUpdate);

                    ICommContext context = this.CurrentContext;
                    
                    // Cancellation is checked again after setup, so a task cancelled in the
                    // meantime skips the conversion but still unsubscribes.
                    if (!isTaskCancelled(asyncOp.UserSuppliedState))
                    {
                        // The engine lives only for this conversion: InitializeEngine attaches it
                        // and RemoveEngine detaches it afterwards.
                        IGraphicsEngineWithEvents engine = new WebGraphicsEngine();
                        m_data.InitializeEngine(engine, this.CurrentContext);

                        // keepLeg is true unless the variable equals "0"; an unset variable or any
                        // other value leaves it true.
                        var keepLeg = System.Environment.GetEnvironmentVariable("COOLSIM_KEEP_LEGACY") != "0";
                        // Uses this command's CurrentContext, not the worker application's session
                        // context.
                        m_data.CreateFromLegacy(keepLeg, this.CurrentContext);

                        m_data.RemoveEngine(this.CurrentContext);
                    }
                    reporter.OnReporterUpdate -= new ReporterUpdate(CalculateGeometryComm_OnReporterUpdate);
                }
            }
            catch (System.Exception e)
            {
                m_error = e.Message;
                // Reports full progress (100000) carrying the exception message.
                this.progressUpdate(m_data, 100000, m_error, m_userState);
            }
        }

        private void CalculateGeometryComm_OnReporterUpdate(string id)
        {
            if (!isTaskCancelled(m_userState.UserSuppliedState))
            {
                Base.IReporter reporter = m_app.Session.Reporter;
                // Uses the same scaling of percent times 1000, so 75 gives 75000, and the error
                // text is cleared after being sent once.
                progressUpdate(m_data, (int)((reporter.PercentValue * 100000) / 100), m_error, m_userState);
                m_error = string.Empty;
            }
        }


    }
}
