/*
 * Shows a fixed-size dialog with the progress of a simulation job. Commands arriving through
 * HandleCommandEvent carry a RunStatusReportData. JobProgress.Read turns that data into a progress
 * snapshot, and render() draws the title, run count, banner, stage list, buttons and countdown
 * from it. A one-second timer only counts down the seconds shown until the next recheck and
 * requests no data itself. The Download, View and Stop buttons raise the StartDownloading,
 * ViewReport and KillJob commands, and a stop request stays pending until a KillResult command
 * comes back. Layout is computed in code in DPI-scaled pixels, and the banner and stage-list
 * heights never shrink.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.UtilityControls;
using static Welvoro.CoolSim.Extensions.RunStatusReportManager;
using Welvoro.CoolSim.Forms.Controllers;
using DpiUnits = Welvoro.Comm.Gui.DpiUnits;

namespace Welvoro.CoolSim.Forms.Views
{
    public class RunStatusReportView : ViewBase
    {
        /// <summary>
        /// Logical sizes at 96 DPI, converted through px() before layout.
        /// </summary>
        private const int Edge = 24;
        private const int ContentWidth = 580;
        private const int SectionGap = 16;
        /// <summary>
        /// Countdown lengths in seconds: Retry when the outcome is Offline, Recheck for every other
        /// outcome.
        /// </summary>
        private const int Recheck = 60;
        private const int Retry = 10;

        private RunStatusReportData m_viewData;
        private JobProgress m_progress;
        /// <summary>
        /// Set by a Download click and passed into each later JobProgress.Read.
        /// </summary>
        private bool m_downloading;
        /// <summary>
        /// True from a confirmed stop request until KillResult arrives. While set, it disables
        /// Stop, blanks the countdown, freezes the timer and overrides the banner.
        /// </summary>
        private bool m_stopping;
        private int m_secondsLeft;
        /// <summary>
        /// Largest heights laid out so far, so the dialog does not shrink or jump between updates.
        /// </summary>
        private int m_bannerHeight;
        private int m_listHeight;

        private IContainer components;
        private System.Windows.Forms.Label jobTitle;
        private System.Windows.Forms.Label runCount;
        private StatusBanner banner;
        private JobStageList stageList;
        private System.Windows.Forms.Label countdown;
        private DialogFooter footer;
        private System.Windows.Forms.Button buttonStop;
        private System.Windows.Forms.Button buttonDownload;
        private System.Windows.Forms.Button buttonView;
        private System.Windows.Forms.Button buttonClose;
        private System.Windows.Forms.Timer timer;

        /// <summary>
        /// Latest progress snapshot, which is null until data has been loaded.
        /// </summary>
        public JobProgress Progress { get { return m_progress; } }

        public RunStatusReportView(Welvoro.Comm.Context.ICommContext context)
            : base(context)
        {
            InitializeComponent();
        }

        public override void HandleCommandEvent(IModel sender, Welvoro.Comm.Commands.CommandEventArgs args)
        {
            // Any failure in a handler is reported through the application's message library
            // instead of being thrown.
            try
            {
                switch (args.CommandName)
                {
                    // Handlers that render do nothing visible when no snapshot exists yet.
                    case "UpdateAndShowDialog": updateAndShowDialog(args.Data); break;
                    case "ReloadData": reloadData(args.Data); break;
                    case "KillResult": stopResult(args.Data); break;
                }
            }
            catch (Exception ex)
            {
                CoolSimApplication application = (CoolSimApplication)args.Context.CurrentApplication;
                Welvoro.Comm.Extensions.MessageLibrary messages = (Welvoro.Comm.Extensions.MessageLibrary)((Welvoro.Comm.Base.ContainerComm)application)["Messages"];
                messages.AddException(ex, args.Context);
            }
        }

        private void updateAndShowDialog(Dictionary<string, object> data)
        {
            reloadData(data);
            // The countdown is zeroed after reloadData set it, so the first display starts at zero
            // and an Offline outcome shows the spinner right away. The second render draws that
            // state.
            m_secondsLeft = 0;
            render();
            Show();
            timer.Start();
        }

        private void reloadData(Dictionary<string, object> data)
        {
            // A value of the wrong type yields null and throws here, and a missing key throws too.
            // Both are caught and reported by HandleCommandEvent.
            m_viewData = data["ViewData"] as RunStatusReportData
                ?? throw new Exception("Invalid Input Data.");
            read();
            // For example, Offline waits 10 seconds and any other outcome waits 60.
            m_secondsLeft = m_progress.Outcome == JobOutcome.Offline ? Retry : Recheck;
            render();
        }

        private ReportStage stoppedAt
        {
            get
            {
                Welvoro.Comm.Containers.DocumentComm document = Context.CurrentRootDocument as Welvoro.Comm.Containers.DocumentComm;
                // Without a current root document, the stopped-at stage falls back to
                // ReportStage.NotStarted.
                return (document == null) ? ReportStage.NotStarted : document.ReportStages;
            }
        }

        private void read()
        {
            // Passes the previous snapshot, which is null on the first read, along with the
            // downloading flag and the stopped-at stage.
            m_progress = JobProgress.Read(
                m_viewData.Status,
                m_viewData.Message,
                stoppedAt,
                m_downloading,
                m_progress,
                m_viewData.Runs,
                m_viewData.Job);
        }

        /// <summary>
        /// Outcomes not listed here, such as Downloading, get the Info icon.
        /// </summary>
        private static MessageIcon iconFor(JobOutcome outcome)
        {
            switch (outcome)
            {
                case JobOutcome.Ready:
                case JobOutcome.Downloaded: return MessageIcon.Success;
                case JobOutcome.Failed:
                case JobOutcome.Disconnected: return MessageIcon.Error;
                case JobOutcome.Stopped:
                case JobOutcome.Offline:
                case JobOutcome.Partial: return MessageIcon.Warning;
                default: return MessageIcon.Info;
            }
        }

        private void render()
        {
            // Nothing is drawn before the first successful read.
            if (m_progress == null) return;

            jobTitle.Text = m_viewData.JobTitle;
            // Null Runs means a single run: it shows "1 RUN" and makes View Online visible.
            // Otherwise 3 runs show "CPV · 3 RUNS" and 1 shows "CPV · 1 RUN".
            runCount.Text = (m_progress.Runs == null)
                ? "1 RUN"
                : "CPV · " + m_progress.Runs.Count + ((m_progress.Runs.Count == 1) ? " RUN" : " RUNS");

            renderBanner();
            stageList.Set(m_progress.Rows, m_viewData.JobTitle);

            buttonStop.Enabled = m_progress.CanStop && !m_stopping;
            buttonView.Visible = (m_progress.Runs == null);
            buttonView.Enabled = m_progress.CanView;
            buttonDownload.Text = m_progress.DownloadLabel;
            buttonDownload.Enabled = m_progress.CanDownload;
            DaylightTheme.SetPrimary(buttonDownload, m_progress.CanDownload);
            // Enter triggers the download only while a download is possible.
            AcceptButton = (m_progress.CanDownload ? (IButtonControl)buttonDownload : null);

            countdown.Text = m_stopping ? string.Empty : JobProgress.Countdown(m_progress.Outcome, m_secondsLeft);

            layoutContent();
        }

        private void renderBanner()
        {
            JobOutcome outcome = m_progress.Outcome;

            if (m_stopping)
            {
                banner.Set(MessageIcon.Info, true, "Stopping the job", "Asking the simulation facility to stop it.");
                return;
            }

            // Spins while downloading, or while Offline once the retry countdown has reached zero.
            bool spinning = ((outcome == JobOutcome.Downloading) || ((outcome == JobOutcome.Offline) && (m_secondsLeft == 0)));
            banner.Set(iconFor(outcome), spinning, m_progress.Heading, m_progress.Detail);
        }

        private int px(int logical)
        {
            return DpiUnits.Px(this, logical);
        }

        private void layoutContent()
        {
            int edge = px(Edge);
            int width = px(ContentWidth);
            int gap = px(16);
            SuspendLayout();

            int top = edge;
            // The title gets the width left after the measured run-count text minus a 12 px gap,
            // and never less than 1. At 96 DPI with a 90 px count, that is 580 − 90 − 12 = 478.
            int countWidth = TextRenderer.MeasureText(runCount.Text, runCount.Font, new Size(int.MaxValue, int.MaxValue), TextFormatFlags.NoPrefix | TextFormatFlags.SingleLine).Width;
            jobTitle.SetBounds(edge, top, Math.Max(1, width - countWidth - px(12)), jobTitle.PreferredHeight);
            runCount.SetBounds(edge + width - countWidth, top, countWidth, jobTitle.PreferredHeight);
            top = jobTitle.Bottom + gap;

            // Minimum banner height: two 12 px paddings, one Strong line, 2 px, and two Body
            // lines.
            int minimum = px(12) + px(12) + DaylightTheme.Strong.Height + px(2) + DaylightTheme.Body.Height + DaylightTheme.Body.Height;
            m_bannerHeight = Math.Max(m_bannerHeight, Math.Max(minimum, banner.PreferredHeight(width)));
            banner.SetBounds(edge, top, width, m_bannerHeight);
            top = banner.Bottom + gap;

            m_listHeight = Math.Max(m_listHeight, stageList.PreferredHeight(width));
            stageList.SetBounds(edge, top, width, m_listHeight);
            top = stageList.Bottom + px(8);

            countdown.SetBounds(edge, top, width, countdown.PreferredHeight);
            top = countdown.Bottom + edge;

            // At 96 DPI the client width is 580 + 2 × 24 = 628, which matches the initial size.
            Size desired = new Size(width + 2 * edge, top + footer.Height);
            // Assigning only on change avoids a resize on every render.
            if (ClientSize != desired) ClientSize = desired;

            ResumeLayout(true);
        }

        private void timer_Tick(object sender, EventArgs e)
        {
            // The count stops at zero and stays there until reloadData sets it again.
            if ((m_progress == null) || m_stopping || !m_progress.Rechecks || (m_secondsLeft <= 0)) return;

            m_secondsLeft--;
            countdown.Text = JobProgress.Countdown(m_progress.Outcome, m_secondsLeft);
            // Reaching zero redraws the banner so an Offline outcome switches to the spinner.
            if (m_secondsLeft == 0) renderBanner();
        }

        private void buttonDownload_Click(object sender, EventArgs e)
        {
            // Set before read() so the new snapshot reflects the started download.
            m_downloading = true;
            Dictionary<string, object> data = new Dictionary<string, object>
            {
                { "ReportStage", m_progress.CurrentStage },
                { "ReportStatusStage", null },
                { "ReportDownloadStart", true }
            };
            read();
            render();
            FireViewPropertyChanged(this, CreateCommandEventArgs("StartDownloading", data));
        }

        private void buttonView_Click(object sender, EventArgs e)
        {
            FireViewPropertyChanged(this, CreateCommandEventArgs("ViewReport", new Dictionary<string, object>()));
        }

        private void buttonStop_Click(object sender, EventArgs e)
        {
            // Button2 makes "No" the default answer.
            DialogResult confirm = DaylightMessageBox.Show("Stop this job?" + "\n" +
                "The simulation facility stops working on it, and it can't be resumed. To get a report, you'd run the simulation again.",
                "Stop Job", MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2);
            if (confirm != DialogResult.Yes) return;

            m_stopping = true;
            render();
            // Repaints at once so the stopping banner appears before KillJob is raised.
            Update();
            Dictionary<string, object> data = new Dictionary<string, object>
            {
                { "ReportStage", m_progress.CurrentStage },
                { "ReportStatusStage", null }
            };
            FireViewPropertyChanged(this, CreateCommandEventArgs("KillJob", data));
        }

        private void stopResult(Dictionary<string, object> data)
        {
            // Cleared before the reread so render restores the normal banner, countdown and Stop
            // button.
            m_stopping = false;

            object flag;
            // Only a boolean true counts as stopped. A missing key or a value of another type is
            // treated as failure.
            bool stopped = data.TryGetValue("Stopped", out flag) && (flag is bool) && (bool)flag;

            read();
            render();

            if (!stopped)
            {
                string reason;
                object raw;
                // A non-string Result becomes null before it is passed to StopFailure.
                reason = data.TryGetValue("Result", out raw) ? raw as string : null;
                DaylightMessageBox.Show("Couldn't stop the job" + "\n" + JobProgress.StopFailure(reason),
                    "Stop Job", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void buttonClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        protected override void Dispose(bool disposing)
        {
            // components owns the timer, so disposing it disposes the timer.
            if (disposing && (components != null)) components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates the controls without positions, because layoutContent places them. Closing the
        /// form stops the timer.
        /// </summary>
        private void InitializeComponent()
        {
        	this.components = new System.ComponentModel.Container();
        	// 
        	// self
        	// 
        	this.SuspendLayout();
        	this.AutoScaleDimensions = new System.Drawing.SizeF(96f, 96f);
        	this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
        	this.Font = DaylightTheme.Body;
        	this.BackColor = DaylightTheme.Surface;
        	this.Text = "Status Report";
        	this.Name = "RunStatusReportView";
        	this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
        	this.MaximizeBox = false;
        	this.MinimizeBox = false;
        	this.ShowIcon = false;
        	this.ShowInTaskbar = false;
        	this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
        	// 
        	// timer
        	// 
        	this.timer = new System.Windows.Forms.Timer(this.components);
        	this.timer.Interval = 1000;
        	this.timer.Tick += new System.EventHandler(this.timer_Tick);
        	// 
        	// jobTitle
        	// 
        	this.jobTitle = new System.Windows.Forms.Label();
        	this.jobTitle.AutoSize = false;
        	this.jobTitle.AutoEllipsis = true;
        	this.jobTitle.Font = DaylightTheme.Title;
        	this.jobTitle.UseMnemonic = false;
        	// 
        	// runCount
        	// 
        	this.runCount = new System.Windows.Forms.Label();
        	this.runCount.AutoSize = false;
        	this.runCount.Font = DaylightTheme.Strong;
        	this.runCount.ForeColor = DaylightTheme.InkSecondary;
        	this.runCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
        	this.runCount.UseMnemonic = false;
        	// 
        	// banner
        	// 
        	this.banner = new Welvoro.Comm.Gui.UtilityControls.StatusBanner();
        	// 
        	// stageList
        	// 
        	this.stageList = new Welvoro.CoolSim.Forms.Views.JobStageList();
        	// 
        	// countdown
        	// 
        	this.countdown = new System.Windows.Forms.Label();
        	this.countdown.AutoSize = false;
        	this.countdown.ForeColor = DaylightTheme.InkMuted;
        	this.countdown.UseMnemonic = false;
        	// 
        	// footer
        	// 
        	this.footer = new Welvoro.Comm.Gui.UtilityControls.DialogFooter();
        	this.footer.TabIndex = 0;
        	// 
        	// buttonStop
        	// 
        	this.buttonStop = new System.Windows.Forms.Button();
        	this.buttonStop.Text = "Stop Job…";
        	this.buttonStop.UseVisualStyleBackColor = false;
        	this.buttonStop.Enabled = false;
        	DialogFooter.StyleButton(this.buttonStop);
        	this.buttonStop.Click += new System.EventHandler(this.buttonStop_Click);
        	this.footer.SetLeft(this.buttonStop);
        	// 
        	// buttonDownload
        	// 
        	this.buttonDownload = new System.Windows.Forms.Button();
        	this.buttonDownload.Text = "Download Report";
        	this.buttonDownload.UseVisualStyleBackColor = false;
        	this.buttonDownload.Enabled = false;
        	this.buttonDownload.Click += new System.EventHandler(this.buttonDownload_Click);
        	// 
        	// buttonView
        	// 
        	this.buttonView = new System.Windows.Forms.Button();
        	this.buttonView.Text = "View Online";
        	this.buttonView.UseVisualStyleBackColor = false;
        	this.buttonView.Enabled = false;
        	this.buttonView.Click += new System.EventHandler(this.buttonView_Click);
        	// 
        	// buttonClose
        	// 
        	this.buttonClose = new System.Windows.Forms.Button();
        	this.buttonClose.Text = "Close";
        	this.buttonClose.UseVisualStyleBackColor = false;
        	this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
        	// 
        	// footer buttons
        	// 
        	this.footer.Add(this.buttonDownload);
        	this.footer.Add(this.buttonView);
        	this.footer.Add(this.buttonClose);
        	this.footer.Arrange(new System.Windows.Forms.Button[] {
        			this.buttonDownload,
        			this.buttonView,
        			this.buttonClose}, this);
        	// 
        	// form
        	// 
        	this.Controls.AddRange(new System.Windows.Forms.Control[] {
        			this.jobTitle,
        			this.runCount,
        			this.banner,
        			this.stageList,
        			this.countdown,
        			this.footer});
        	this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(delegate(object sender, FormClosedEventArgs e)
{
    this.timer.Stop();
});
        	this.ClientSize = new System.Drawing.Size(628, 420);
        	this.ResumeLayout(false);
        }
    }
}
