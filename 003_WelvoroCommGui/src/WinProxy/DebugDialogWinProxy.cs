/*
 * Shows a separate DebugView window bound to a DebugDialogViewSpec and keeps it filled with the
 * spec's debug output and command events. ConstructElement subscribes to the spec's EventHook and
 * attaches its recorder, and ActivateElement creates the window on demand, binds it to the current
 * application, clears it and shows it. Refresh copies across only the DebugOut entries added since
 * the previous refresh, tracked by m_logPos, and each EventHook call becomes a timestamped event
 * while a window exists. Closing the window drops m_control, so the next activation builds a new
 * one.
 */
using System;
using System.Windows.Forms;

using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Forms;

namespace Welvoro.Comm.Gui.WinProxy
{
    public class DebugDialogWinProxy : WinFormsProxy
    {
        #region Public Properties ***************************************

        public override bool CanHaveLabel { get { return true; } }

        /// <summary>
        /// The debug view is a window of its own, so its parent does not take it as a child control.
        /// </summary>
        public override bool IsTopLevelObject() { return true; }

        public override bool HasVisible { get { return true; } }

        public override bool HasEnabled { get { return true; } }

        public override bool HasExpanded { get { return false; } }

        public override bool HasChecked { get { return true; } }

        public override bool HasSelected { get { return false; } }

        public override bool HasTextFont { get { return true; } }

        public override bool HasTextColor { get { return true; } }

        #endregion // Public Properties ******************************

        #region Constructors ***************************************

        public DebugDialogWinProxy()
        {
            m_logPos = 0;
        }

        #endregion // Constructors **********************************

        #region Public Methods ***************************************

        public override void ConstructElement()
        {
            base.ConstructElement();

            // ViewSpec must be a DebugDialogViewSpec, otherwise this cast throws
            // InvalidCastException.
            DebugDialogViewSpec l_spec = (DebugDialogViewSpec)ViewSpec;
            l_spec.EventHook += new EventInfo(spec_EventHook);
            l_spec.AttachRecorder();
        }

        public override void Add(IControlProxy child)
        {
            base.Add( child );
        }

        public override bool ActivateElement()
        {
            // A window that was closed has left m_control null, so a new DebugView is made; a
            // window still open is reused and cleared.
            if( m_control == null )
            {
                m_control = new DebugView();
            }
            DebugView l_gcDebug = (DebugView)m_control;

            l_gcDebug.SetApp(ViewSpec.CurrentContext.CurrentApplication);
            l_gcDebug.Clear();
            l_gcDebug.FormClosed += new FormClosedEventHandler(debug_FormClosed);
            l_gcDebug.Show();

            return true;
        }

        private void debug_FormClosed(object sender, FormClosedEventArgs e)
        {
            // With the reference cleared, Refresh and spec_EventHook do nothing until
            // ActivateElement creates a new window.
            m_control = null;
        }

        public override void Reset()
        {
            base.Reset();
        }

        public override void Refresh()
        {
            base.Refresh();

            DebugView l_gcDebug = (DebugView)m_control;
            if (l_gcDebug == null)
            { 
                return; 
            }
            DebugDialogViewSpec l_spec = (DebugDialogViewSpec)ViewSpec;

            // Example: with m_logPos at 3 and 5 entries, entries 3 and 4 are written and m_logPos
            // becomes 5; m_logPos only grows, so entries before it are not sent again.
            int cnt = l_spec.DebugOut.Count;
            if (cnt > m_logPos)
            {
                // write history
                while (m_logPos < cnt)
                {
                    l_gcDebug.SetDebugInfo(l_spec.DebugOut[m_logPos]);
                    m_logPos++;
                }
            }

        }

        #endregion // Public Methods **********************************

        #region Event Handlers ***************************************

        private void spec_EventHook(ICommBase sender, CommandEventArgs args)
        {
            DebugView l_gcDebug = (DebugView)m_control;
            if (l_gcDebug != null)
            {
                // Events raised while no window is open are dropped rather than queued; each one
                // is stamped with the local time at which the hook fires.
                l_gcDebug.AddEvent(args.CommandName, DateTime.Now, args.ToString());
            }
        }

        #endregion // Event Handlers **********************************

        #region Member Variables ***************************************
        /// <summary>
        /// Index of the next DebugOut entry Refresh has yet to write; starts at 0.
        /// </summary>
        int m_logPos;
        #endregion // Member Variables **********************************
    }
}
