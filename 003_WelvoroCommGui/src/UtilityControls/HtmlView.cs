/*
 * Shows an HTML string in an embedded WebView2, and falls back to a text notice when the browser
 * engine cannot start. Setting Html stores the text and calls Display. Creating the browser's
 * window handle also calls Display, so text set earlier is shown once the engine exists. Display
 * navigates directly when the engine is ready. Otherwise it starts engine creation once, and
 * either navigates, swaps in the notice, or re-posts itself after an aborted creation.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

using Welvoro.Comm.Gui.WinProxy;
using Microsoft.Web.WebView2.Core;
using WebView2Control = Microsoft.Web.WebView2.WinForms.WebView2;

namespace Welvoro.Comm.Gui.UtilityControls
{
    /// <summary>
    /// Shows an HTML string in WebView2, or a notice when the engine cannot start.
    /// </summary>
    public class HtmlView : Control
    {
        // HRESULT of an aborted WebView2 creation; creation is retried a few times.
        private const int E_ABORT = unchecked((int)0x80004004);

        /// <summary>
        /// Notice text shown in place of the browser when the WebView2 runtime is absent.
        /// </summary>
        private const string RuntimeMissing = "This view needs the Microsoft Edge WebView2 Runtime, which is not installed on this computer.\r\n\r\nInstall it from https://go.microsoft.com/fwlink/p/?LinkId=2124703 and restart CoolSim.";

        private readonly WebView2Control m_web;
        private readonly Label m_notice;

        /// <summary>
        /// Never null. The setter maps null to an empty string before it is navigated.
        /// </summary>
        private string m_html = string.Empty;
        /// <summary>
        /// Set while engine creation is being awaited, so later calls to Display only store text.
        /// Because m_html is read after the awaits, the latest value set during creation is the one
        /// displayed.
        /// </summary>
        private bool m_starting;
        /// <summary>
        /// Never reset, so across the control's whole life at most three aborted creations are
        /// retried.
        /// </summary>
        private int m_aborts;

        public string Html
        {
            get { return m_html; }
            set
            {
                m_html = value ?? string.Empty;
                Display();
            }
        }

        public HtmlView()
        {
            m_web = new WebView2Control { Dock = DockStyle.Fill };
            m_notice = new Label
            {
                Dock = DockStyle.Fill,
                Padding = new Padding(16),
                BackColor = Color.White,
                Visible = false
            };

            // Display returns early until the browser's handle exists, so this event is what first
            // starts the engine.
            m_web.HandleCreated += (_, __) => Display();
            Controls.Add(m_web);
            Controls.Add(m_notice);
        }

        private async void Display()
        {
            // Covers a disposed control and text set before the browser window exists; the later
            // handle event will call Display again.
            if (IsDisposed || !m_web.IsHandleCreated)
                return;

            if (m_web.CoreWebView2 != null)
            {
                m_web.CoreWebView2.NavigateToString(m_html);
                return;
            }

            if (m_starting)
                return;

            m_starting = true;
            var retry = false;
            try
            {
                var environment = await WebBrowserWinProxy.Environment();
                await m_web.EnsureCoreWebView2Async(environment);

                // The control can be disposed while the awaits are pending, so navigation is
                // skipped in that case.
                if (!IsDisposed)
                    m_web.CoreWebView2.NavigateToString(m_html);
            }
            catch (WebView2RuntimeNotFoundException)
            {
                ShowNotice(RuntimeMissing);
            }
            catch (COMException ex) when (ex.HResult == E_ABORT && m_aborts < 3)
            {
                // Only an aborted creation is retried, and only while fewer than three have
                // occurred; other errors fall through to the generic notice.
                m_aborts++;
                retry = true;
            }
            catch (Exception ex)
            {
                ShowNotice("This view could not start.\r\n\r\n" + ex.Message);
            }
            finally
            {
                // Cleared before any retry is posted, so the re-posted Display is not blocked by
                // the guard.
                m_starting = false;
            }

            // The retry is queued on this control's message loop instead of called directly, so it
            // runs after the current call finishes; it needs this control's own handle to still
            // exist.
            if (retry && !IsDisposed && IsHandleCreated)
                BeginInvoke(new Action(Display));
        }

        /// <summary>
        /// Hides the browser and shows the label in its place. The two are docked over the same
        /// area, so only one should be visible.
        /// </summary>
        private void ShowNotice(string text)
        {
            if (IsDisposed)
                return;

            m_web.Visible = false;
            m_notice.Text = text;
            m_notice.Visible = true;
        }
    }
}
