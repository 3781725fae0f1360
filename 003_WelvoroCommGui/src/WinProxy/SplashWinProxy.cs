/*
 * Drives the shared splash screen from a SplashViewSpec. ActivateElement shows it on a new
 * background thread. Refresh fills in the image and the text grid once, then updates the status
 * cell whenever the status changes, and DestroyElement closes the screen. Every call goes through
 * SplashThreadedProxy, so all instances of this proxy work on the same Splash. Children are
 * ignored and warnings about mismatched events are turned off.
 */
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using System.Threading;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using System.IO;
using System;


namespace Welvoro.Comm.Gui.WinProxy
{
    public class SplashWinProxy : WinFormsProxy
    {
        /// <summary>
        /// Set by the first Refresh so that the image and fixed texts are loaded only once.
        /// </summary>
        private bool m_hasLoadedImage;
        /// <summary>
        /// Last status text written to the splash; lets Refresh skip rewriting an unchanged status.
        /// </summary>
        private string m_lastProgress;

        public override bool CanHaveLabel
        {
            get
            {
                return false;
            }
        }

        public override bool HasVisible
        {
            get
            {
                return true;
            }
        }

        public override bool HasEnabled
        {
            get
            {
                return false;
            }
        }

        public override bool HasExpanded
        {
            get
            {
                return false;
            }
        }

        public override bool HasChecked
        {
            get
            {
                return false;
            }
        }

        public override bool HasSelected
        {
            get
            {
                return false;
            }
        }

        public override bool HasTextFont
        {
            get
            {
                return true;
            }
        }

        public override bool HasTextColor
        {
            get
            {
                return true;
            }
        }

        protected override void constructControls()
        {
            base.constructControls();
        }

        protected override void initializeControls()
        {
            base.initializeControls();
        }

        public override void Add(Interfaces.IControlProxy child)
        {
        }

        protected override bool shouldWarnABoutMisMatchEvents()
        {
            // Returning false turns off the base warning about mismatched events for this proxy.
            return false;
        }

        public override void Reset()
        {
            base.Reset();
        }

        public override bool ActivateElement()
        {
            // As a background thread it does not keep the process alive on its own, and the method
            // returns true without waiting for the splash to appear.
            Thread workerThread = new Thread(SplashThreadedProxy.ShowSplashScreen);
            workerThread.IsBackground = true;
            workerThread.Start();
            return true;
        }

        public override void Refresh()
        {
            if (!m_hasLoadedImage)
            {
                // Without a ResourceId no image is set.
                if (!String.IsNullOrEmpty(this.ViewSpec.ResourceId))
                {
                    Stream stream = ViewSpec.GetResourceAsStream();
                    SplashThreadedProxy.SetImage(stream);
                }

                // Copies a grid of 4 rows by 2 columns, with jx as the row and ix as the column,
                // so GetTextAt(1, 0) lands in row 1, column 0.
                for (int ix = 0; ix < 2; ix++)
                    for (int jx = 0; jx < 4; jx++)
                    {
                        SplashThreadedProxy.SetText(jx, ix, ((SplashViewSpec)ViewSpec).GetTextAt(jx, ix));
                    }

                m_hasLoadedImage = true;
            }

            string status = ((SplashViewSpec)ViewSpec).CurrentStatus;

            // The status is written when none has been recorded yet or when it differs from the
            // last one, so an empty status is rewritten on every Refresh; it goes to row 2, column
            // 1, overriding what the grid loop put there.
            if (String.IsNullOrEmpty(m_lastProgress) || m_lastProgress != status)
            {
                this.SetProgressStatus(2, 1, status);
            }

            base.Refresh();
        }

        public virtual void SetProgressStatus(int row, int col, string statusTxt)
        {
            // The text is recorded before writing so the next Refresh can compare against it.
            this.m_lastProgress = statusTxt;
            SplashThreadedProxy.SetText(row, col, statusTxt);
        }

        public override void DestroyElement()
        {
            SplashThreadedProxy.CloseSplashScreen();
        }
    }
}
