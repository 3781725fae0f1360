/*
 * Turns one status reading for a simulation job into what its detail card shows: a state for each
 * stage, the rows of the table underneath, a heading, a detail line and an outcome. Read parses
 * the status dictionary into stage states, keeps the previous stages when a connection error
 * leaves the reading blank, and applies any stop. A job with per-variation readings then goes
 * through readRuns, which builds each row with readRun and runBar and folds the rows back into the
 * shared stage states. Any other job gets one row, from platformRow or singleRow. The remaining
 * static helpers word durations, countdowns and stop results for the same card.
 */
using Welvoro.Comm.Containers;
using System;
using System.Collections.Generic;
using System.Globalization;

namespace Welvoro.CoolSim.Forms.Views
{
    /// <summary>
    /// The stages a simulation job reports as it runs, and how far along they are.
    /// </summary>
    public sealed class JobProgress
    {
        /// <summary>
        /// Indexes into Keys and Stages: the mesh stage, the report stage and the client-side
        /// download stage.
        /// </summary>
        private const int Mesh = 2;
        private const int Report = 5;
        private const int Download = 6;

        // The name of each stage, as the status is keyed.
        public static readonly string[] Keys = new string[]
        {
            "Job Upload",
            "Input File Generation",
            "Mesh Generation",
            "CFD Simulation",
            "Graphics Generation",
            "Report Generation",
            "Download Report"
        };

        /// <summary>
        /// Short display names, in the same order as Keys.
        /// </summary>
        public static readonly string[] Names = new string[]
        {
            "Upload", "Prepare input files", "Build mesh",
            "Solve", "Make graphics", "Write report", "Download report"
        };

        // The same stages, worded for "stopped during ...".
        static readonly string[] s_during = new string[]
        {
            "the upload", "input file preparation", "meshing", "the solve",
            "graphics", "report writing", "the download"
        };

        // The sequential steps of one run that produces a report, in order.
        public static readonly string[] Steps = new string[]
        {
            "mesh",
            "solve",
            "graphics",
            "report",
        };

        // The five segments of one run's bar.
        public static readonly string[] SegmentNames = new string[]
        {
            "Model", "Mesh", "Solve", "Post", "Report"
        };

        // What a segment is doing while it is the one being worked on.
        static readonly string[] s_segmentDoing = new string[]
        {
            "Building the model", "Building the mesh", "Solving", "Making graphics",
            "Writing the report"
        };

        // Which segment of the bar each of the four steps lights.
        static readonly int[] s_stepSegment = new int[] { 1, 2, 3, 4 };

        /// <summary>
        /// Wording for "failed or stopped during ...", one entry for each entry of Steps and in the
        /// same order.
        /// </summary>
        static readonly string[] s_stepDuring = new string[]
        {
            "meshing", "the solve", "graphics", "report writing"
        };

        /// <summary>
        /// What a run is doing while each entry of Steps is underway, in the same order as Steps.
        /// </summary>
        static readonly string[] s_stepDoing = new string[]
        {
            "Building the mesh", "Solving", "Making graphics", "Writing the report"
        };

        /// <summary>
        /// One state for each entry of Keys, at the same index; the constants above index into it.
        /// </summary>
        public StageState[] Stages { get; private set; }

        // One row per variation, when the job has runs to report on.
        public IList<StageRow> Runs { get; private set; }

        // What the table underneath shows: one row per variation, or the job itself.
        public IList<StageRow> Rows { get; private set; }

        /// <summary>
        /// The download button's caption; readRuns counts ready reports into it, and a single-row
        /// job always gets "Download Report".
        /// </summary>
        public string DownloadLabel { get; private set; }

        /// <summary>
        /// A status carrying this key marks the client as offline; Read only checks that the key is
        /// present.
        /// </summary>
        public const string ConnectionErrorKey = "Connection Error";

        /// <summary>
        /// A status carrying this key makes Read report lost contact, unless the job was stopped.
        /// </summary>
        public const string CommunicationErrorKey = "Communication Error";

        /// <summary>
        /// A status carrying this key counts as a stop even when no stopped-at stage is given.
        /// </summary>
        public const string StoppedKey = "Job Stopped";

        /// <summary>
        /// Set only through set, once for each reading, by the first matching case in Read or
        /// readRuns.
        /// </summary>
        public JobOutcome Outcome { get; private set; }

        /// <summary>
        /// One line saying where the job has got to, in words a user can act on.
        /// </summary>
        public string Heading { get; private set; }

        /// <summary>
        /// The sentence under Heading; it can be empty when the platform sent no message.
        /// </summary>
        public string Detail { get; private set; }

        /// <summary>
        /// The stage being worked on, by index into <see cref="Keys"/>, or −1 when every stage
        /// is done.
        /// </summary>
        public int Current { get; private set; }

        public ReportStage CurrentStage
        {
            // ReportStage numbers stages one higher than their index in Keys, so Current 0 becomes
            // stage 1, and −1 (nothing left undone) becomes Completed. Line 202 undoes the same
            // offset, so the two have to change together.
            get { return Current < 0 ? ReportStage.Completed : (ReportStage)(Current + 1); }
        }

        /// <summary>
        /// Only a running job offers a stop; a job that is still being checked or is offline does
        /// not.
        /// </summary>
        public bool CanStop { get { return Outcome == JobOutcome.Running; } }

        /// <summary>
        /// Viewing online is offered only for a job without per-variation rows whose report stage
        /// is done.
        /// </summary>
        public bool CanView { get { return Runs == null && Stages[Report] == StageState.Done; } }

        /// <summary>
        /// Downloads stay available after a failed download, so the user can try again.
        /// </summary>
        public bool CanDownload
        {
            get
            {
                return Stages[Report] == StageState.Done
                    && Outcome != JobOutcome.Downloading && Outcome != JobOutcome.Downloaded;
            }
        }

        // Whether a timer should be asking the platform again. A report that is ready or one
        // that has been downloaded has nothing left to wait for, and a job that has stopped
        // needs someone to resubmit it, so none of them keep polling. An offline client does.
        public bool Rechecks
        {
            get
            {
                return Outcome == JobOutcome.Checking || Outcome == JobOutcome.Running
                    || Outcome == JobOutcome.Offline;
            }
        }

        /// <summary>
        /// Instances come only from Read, which fills every property.
        /// </summary>
        private JobProgress() { }

        /// <summary>
        /// Settles the detail card for one job from what came back for it.
        /// </summary>
        public static JobProgress Read(IDictionary<string, string> status, string message,
            ReportStage stoppedAt, bool downloading, JobProgress previous)
        {
            // Same as the fuller overload, with no variation readings and no whole-job reading.
            return Read(status, message, stoppedAt, downloading, previous, null);
        }

        /// <summary>
        /// As <see cref="Read(IDictionary{string, string}, string, ReportStage, bool, JobProgress)"/>,
        /// but knowing the job's variations.
        /// </summary>
        public static JobProgress Read(IDictionary<string, string> status, string message,
            ReportStage stoppedAt, bool downloading, JobProgress previous, IList<RunReading> runs)
        {
            // No whole-job reading, so a single-row job gets its row from singleRow.
            return Read(status, message, stoppedAt, downloading, previous, runs, null);
        }

        /// <summary>
        /// <see cref="Read(IDictionary{string, string}, string, ReportStage, bool, JobProgress, IList{RunReading})"/>,
        /// and knowing why the whole job was cancelled.
        /// </summary>
        public static JobProgress Read(IDictionary<string, string> status, string message,
            ReportStage stoppedAt, bool downloading, JobProgress previous,
            IList<RunReading> runs, RunReading job)
        {
            // A missing status reads as every stage waiting.
            status = status ?? new Dictionary<string, string>();
            var progress = new JobProgress();

            var stages = new StageState[Keys.Length];
            for (int i = 0; i < Keys.Length; i++)
            {
                string value;
                // A stage absent from the status, or with a value parse does not know, counts as
                // waiting.
                stages[i] = parse(status.TryGetValue(Keys[i], out value) ? value : null);
            }

            bool offline = status.ContainsKey(ConnectionErrorKey);

            bool broken = status.ContainsKey(CommunicationErrorKey);

            // A connection or communication error can arrive with no stage values. The previous
            // bar is kept then, so it does not drop back to all waiting. The array is cloned so
            // that the download and stop edits below leave the previous reading's array unchanged.
            if ((offline || broken) && previous != null && allWaiting(stages))
            {
                stages = (StageState[])previous.Stages.Clone();
            }

            // Until the client itself sees the download in flight, that stage waits.
            if (stages[Download] == StageState.Running && !downloading)
            {
                // A download the platform calls running is shown as waiting until this client is
                // fetching it itself.
                stages[Download] = StageState.Waiting;
            }

            // A stop counts either from the named stage or from the status key alone.
            bool stopped = stoppedAt != ReportStage.NotStarted || status.ContainsKey(StoppedKey);

            int running = -1;
            if (stoppedAt != ReportStage.NotStarted)
            {
                // The Platform names the one it cancelled, and everything after it never ran.
                running = (int)stoppedAt - 1;
                // For example, a stoppedAt whose value is 4 gives running 3, so the first three
                // stages become done, CFD Simulation is stopped, and the rest wait.
                for (int i = 0; i < stages.Length; i++)
                    stages[i] = i < running ? StageState.Done : (i == running ? StageState.Stopped : StageState.Waiting);
            }
            else if (stopped)
            {
                // Without a named stage, each running stage becomes stopped, and running keeps the
                // index of the last one for the "during" wording.
                for (int i = 0; i < stages.Length; i++)
                {
                    if (stages[i] == StageState.Running)
                    {
                        stages[i] = StageState.Stopped;
                        running = i;
                    }
                }
            }

            // Null becomes empty, so later Length checks and comparisons never meet null.
            message = (message ?? string.Empty).Trim();

            List<StageRow> rows = null;
            // Fresh per-variation readings take priority over any kept from before.
            if (runs != null && runs.Count > 0)
            {
                rows = new List<StageRow>();
                foreach (var run in runs)
                {
                    rows.Add(readRun(run));
                }
            }
            else if ((offline || broken) && previous != null && previous.Runs != null)
            {
                // While offline or out of contact, the previous rows are carried over in a new
                // list.
                rows = new List<StageRow>(previous.Runs);
            }

            if (rows != null)
            {
                // readRuns fills every property itself, so the single-row path below is skipped.
                progress.readRuns(rows, stages, stopped, offline, broken, message);
                return progress;
            }

            progress.Stages = stages;
            // −1 when every stage is done, which CurrentStage reads as Completed.
            progress.Current = Array.FindIndex(stages, s => s != StageState.Done);

            // A whole-job reading is used only when the upload did not fail; otherwise the row
            // comes from the stage states alone.
            bool haveJob = job != null && stages[0] != StageState.Failed;
            StageRow row = haveJob ? platformRow(stages, job, stopped) : singleRow(stages);

            progress.Rows = new List<StageRow> { row };
            progress.DownloadLabel = "Download Report";

            int failedAt = Array.IndexOf(stages, StageState.Failed);
            // With a job reading, the wording comes from where its row's bar stopped, e.g. " while
            // solving". Without one, it comes from the stage found stopped above, e.g. " during
            // the solve". It stays empty when neither says where.
            string ending = haveJob ? JobProgress.ending(row) : (running >= 0 ? " during " + s_during[running] : string.Empty);

            if (stopped)
            {
                // A stop outranks every other outcome, including errors and failures further down.
                progress.set(JobOutcome.Stopped, "Job stopped",
                    (ending.Length > 0 ? "It was stopped" + ending + ". " : string.Empty)
                    + "To get a report, run the simulation again.");
            }
            else if (broken)
            {
                progress.set(JobOutcome.Disconnected,
                    "Lost contact with the simulation facility", message);
            }
            else if (failedAt >= 0)
            {
                // The message is swapped for a pointer to the job's email only when
                // platformFailure finds it names a cause and the failure is not in the download. A
                // job that never started gets a separate sentence.
                var failNote = job != null && failedAt != Download && platformFailure(message, job)
                    ? (job.StartedAt.HasValue
                        ? "The run failed" + ending + ". The email sent about this job has the cause."
                        : "The run could not start. The email sent about this job has the details.")
                    : message;
                progress.set(JobOutcome.Failed,
                    failedAt == Download ? "Download failed" : "Job failed", failNote);
            }
            else if (offline)
            {
                progress.set(JobOutcome.Offline,
                    "Can't reach the simulation facility",
                    message);
            }
            else if (stages[Download] == StageState.Done)
            {
                progress.set(JobOutcome.Downloaded, "Report downloaded",
                    "It opens in the Reports tab, and it is kept with this project when you save.");
            }
            else if (stages[Download] == StageState.Running)
            {
                progress.set(JobOutcome.Downloading, "Downloading the report",
                    "How long this takes depends on your internet connection.");
            }
            else if (stages[Report] == StageState.Done)
            {
                progress.set(JobOutcome.Ready, "Report ready",
                    "View it online, or download it to keep a copy with this project.");
            }
            else if (Array.IndexOf(stages, StageState.Running) >= 0)
            {
                // A running job's own message, stripped of trailing dots or ellipsis, is preferred
                // to the status message.
                progress.set(JobOutcome.Running, "Job running",
                    haveJob && trimmed(job.Message) != null ? trimmed(job.Message) + "."
                        : message);
            }
            else
            {
                progress.set(JobOutcome.Checking, "Checking the job's status", message);
            }

            return progress;
        }

        private void set(JobOutcome outcome, string heading, string detail)
        {
            Outcome = outcome;
            Heading = heading;
            Detail = detail;
        }

        // A job with one row per variation, each with its own report when it finishes.
        void readRuns(List<StageRow> rows, StageState[] stages, bool stopped, bool offline, bool broken, string message)
        {
            // Each row is counted once: ready, still active (running or waiting), or missed
            // (anything else).
            int total = rows.Count;
            int ready = 0;
            int runningRows = 0;
            StageRow show = null;

            var missed = new List<StageRow>();
            foreach (var row in rows)
            {
                if (row.Ready)
                {
                    ready++;
                    show = row;
                }
                else if (row.State == StageState.Running || row.State == StageState.Waiting)
                {
                    runningRows++;
                }
                else
                {
                    missed.Add(row);
                }
            }

            // Upload and input preparation cover the whole job, so once there are run rows they
            // count as done.
            stages[0] = StageState.Done;
            stages[1] = StageState.Done;
            for (int i = 0; i < Steps.Length; i++)
            {
                // With nothing active, a step is marked done only if some report is ready;
                // otherwise it keeps the state parsed from the status.
                if (runningRows == 0)
                {
                    if (ready > 0) stages[2 + i] = StageState.Done;
                    continue;
                }

                // A step's state is folded over the active rows only. One running row makes it
                // running; otherwise any row not done makes it waiting. E.g. rows at mesh
                // done/solve running and mesh done/solve done give mesh done and solve running.
                StageState folded = StageState.Done;
                foreach (var row in rows)
                {
                    if (row.State != StageState.Running && row.State != StageState.Waiting) continue;

                    StageState step = row.Steps[i];
                    if (step == StageState.Running) folded = StageState.Running;
                    else if (step != StageState.Done && folded == StageState.Done) folded = StageState.Waiting;
                }
                // Steps map onto Keys from index 2, so step 0 (mesh) is Mesh Generation.
                stages[2 + i] = folded;
            }

            Stages = stages;
            Current = Array.FindIndex(stages, s => s != StageState.Done);
            Runs = rows;
            Rows = rows;
            foreach (var row in rows)
            {
                // Only ready rows take the job-wide download state into their status.
                if (row.Ready) fetch(row, stages[Download], row.Status);
            }

            // The count appears only when some but not all reports are ready: 2 of 5 gives
            // "Download 2 Reports".
            DownloadLabel = ready == 0 || ready == total
                ? (total == 1 ? "Download Report" : "Download Reports")
                : "Download " + ready + (ready == 1 ? " Report" : " Reports");

            // Every run was stopped and none finished, which counts as stopped even without a stop
            // signal.
            bool finished = missed.Count == total
                && missed.TrueForAll(r => r.State == StageState.Stopped);

            // A stop with some reports ready and no runs still active falls through to the
            // download and ready cases, so those reports stay reachable.
            if ((stopped && (ready == 0 || runningRows > 0)) || finished)
            {
                set(JobOutcome.Stopped, "Job stopped",
                    ready > 0
                        ? "The reports for the runs that finished can be downloaded once the simulation facility has stopped the others."
                        : "To get reports, run the simulation again.");
            }
            else if (broken)
            {
                set(JobOutcome.Disconnected, "Lost contact with the simulation facility", message);
            }
            else if (stages[Download] == StageState.Failed)
            {
                set(JobOutcome.Failed, "Download failed", message);
            }
            else if (offline)
            {
                set(JobOutcome.Offline, "Can't reach the simulation facility", message);
            }
            else if (stages[Download] == StageState.Done)
            {
                set(JobOutcome.Downloaded,
                    ready == total
                        ? (total == 1 ? "Report downloaded" : "Reports downloaded")
                        : ready + " of " + total + " reports downloaded",
                    "They open in the Reports tab, and they are kept with this project when you save.");
            }
            else if (stages[Download] == StageState.Running)
            {
                set(JobOutcome.Downloading, ready == 1 ? "Downloading the report" : "Downloading the reports",
                    "How long this takes depends on your internet connection.");
            }
            else if (runningRows == 0 && ready == total)
            {
                set(JobOutcome.Ready, total == 1 ? "Report ready" : "Reports ready",
                    "Download them to open them in the Reports tab and keep them with this project.");
            }
            else if (runningRows == 0 && ready > 0)
            {
                // show is the last ready row seen, so it names the one ready run when exactly one
                // is ready.
                string left = ready == 1
                    ? "The report for " + show.Name + " is ready."
                    : "The reports for the other " + ready + " are ready.";
                set(JobOutcome.Partial, ready + " of " + total + " runs finished", didNotFinish(missed) + " " + left);
            }
            else if (runningRows == 0)
            {
                set(JobOutcome.Failed, "Job failed", "None of the " + total + " runs finished.");
            }
            else
            {
                // Sentences are gathered so that the status message is used only when there is
                // nothing to count.
                var said = new List<string>();
                if (total > 1) said.Add(ready + " of " + total + " runs finished.");
                else if (ready > 0) said.Add(ready + " of " + total + " reports ready.");
                if (missed.Count > 0) said.Add(didNotFinish(missed));

                set(JobOutcome.Running, "Job running",
                    said.Count > 0
                        ? string.Join(" ", said.ToArray())
                        : (message.Length > 0 ? message : total + " runs in progress."));
            }
        }

        /// <summary>
        /// One missed run is named with its state and where it stopped, e.g. "Variation 2 failed
        /// while solving."
        /// </summary>
        static string didNotFinish(List<StageRow> missed)
        {
            if (missed.Count == 1)
            {
                var row = missed[0];
                return row.Name + (row.State == StageState.Stopped ? " was stopped" : " failed") + ending(row) + ".";
            }

            string names = string.Empty;
            for (int i = 0; i < missed.Count; i++)
                names += (i == 0 ? string.Empty : (i == missed.Count - 1 ? " and " : ", ")) + missed[i].Name;
            return names + " didn't finish.";
        }

        /// <summary>
        /// The name shown for a run: the baseline, or its variation number.
        /// </summary>
        public static string RunLabel(int run)
        {
            // Zero, and any negative number, read as the baseline.
            return run > 0 ? "Variation " + run : "Baseline";
        }

        /// <summary>
        /// Public entry to readRun, which builds the same row used for each variation.
        /// </summary>
        public static StageRow RunRow(RunReading run)
        {
            return readRun(run);
        }

        static StageRow readRun(RunReading run)
        {
            var label = (run.Label ?? string.Empty).Trim();
            // An empty or blank label falls back to the baseline or variation number.
            var row = new StageRow { Name = label.Length > 0 ? label : RunLabel(run.Run), Steps = new StageState[Steps.Length] };

            // An unknown or missing stage counts as the first step, mesh.
            int doing = Math.Max(0, Array.IndexOf(Steps, (run.Stage ?? string.Empty).Trim().ToLowerInvariant()));
            var reason = (run.Reason ?? string.Empty).Trim();

            switch ((run.State ?? string.Empty).Trim().ToLowerInvariant())
            {
                case "completed":
                    // A completed run without its report yet is shown as still writing the report,
                    // so it is not counted ready.
                    if (run.ReportReady)
                    {
                        place(row, Steps.Length, StageState.Done);
                        row.Ready = true;
                        row.Line = "Report ready" + also(reason, string.Empty);
                    }
                    else
                    {
                        place(row, Steps.Length - 1, StageState.Running);
                        row.Line = s_stepDoing[Steps.Length - 1];
                    }
                    break;

                case "failed":
                    place(row, doing, StageState.Failed);
                    row.Line = "Failed during " + s_stepDuring[doing]
                        + also(reason, "Failed");
                    break;

                case "cancelled":
                    place(row, doing, StageState.Stopped);
                    row.Line = "Stopped during " + s_stepDuring[doing]
                        + also(reason, "Stopped");
                    break;

                case "running":
                    place(row, doing, StageState.Running);
                    row.Line = s_stepDoing[doing]
                        + (doing == 1 && run.Iteration.HasValue ? " · iteration " + run.Iteration.Value.ToString("#,0", CultureInfo.InvariantCulture) : string.Empty);
                    break;

                default:
                    place(row, 0, StageState.Waiting);
                    row.Line = "Waiting to start";
                    break;
            }

            // Steps and Line are set by now; runBar adds the five-segment bar, its caption and the
            // status.
            runBar(row, run, reason);
            return row;
        }

        // The per-run bar and its status line, settled from what the client knows about the
        // run.
        static void runBar(StageRow row, RunReading run, string reason)
        {
            // A completed run's message is ignored, so its caption is built here.
            string stepping = string.Equals((run.State ?? string.Empty).Trim(),
                    "completed", StringComparison.OrdinalIgnoreCase)
                ? null : trimmed(run.Message);
            // A run not yet completed is timed up to Now, while spent shows only for a run with
            // both ends known.
            var elapsed = run.StartedAt.HasValue
                ? (TimeSpan?)((run.CompletedAt ?? Now()) - run.StartedAt.Value) : null;
            string spent = run.StartedAt.HasValue && run.CompletedAt.HasValue
                ? " · " + JobProgress.Duration(elapsed.Value) : string.Empty;

            // The first step holding the row's state, or 0 if none does; s_stepSegment moves it up
            // one, since segment 0 is Model.
            int doing = Math.Max(0, Array.IndexOf(row.Steps, row.State));
            int segment = s_stepSegment[doing];

            row.Status = string.Empty;

            switch (row.State)
            {
                case StageState.Done:
                    fill(row, SegmentNames.Length, StageState.Done);
                    // A reason already ending in a period loses it, since more text may follow.
                    row.Caption = "Finished" + also(reason.TrimEnd('.'), string.Empty) + spent;
                    row.Status = "Report ready";
                    break;

                case StageState.Failed:
                case StageState.Stopped:
                    // Meshing and solving share a bar segment; a run with no iteration count
                    // cannot be told apart between the two.
                    if (doing == 1 && !(run.Iteration > 0))
                    {
                        fill(row, 1, row.State);
                        row.Segments[2] = row.State;
                        row.Joined = true;
                    }
                    else
                    {
                        fill(row, segment, row.State);
                    }

                    // e.g. "Stopped in Solve · user request · 12 min". A reason that only repeats
                    // the state is left out.
                    row.Caption = (row.State == StageState.Failed ? "Failed" : "Stopped")
                        + (row.Joined ? " while meshing or solving" : " in " + SegmentNames[segment])
                        + (row.State == StageState.Failed
                            ? also(reason.TrimEnd('.'), "Failed")
                            : also(reason.TrimEnd('.'), "Stopped", "Cancelled"))
                        + spent;
                    row.Status = "No report";
                    break;

                case StageState.Running:
                    // A solve the client says is still waiting has not started, so this has
                    // to be read before the meshing-and-solving case below.
                    if (doing == 1 && stepping != null && stepping.StartsWith("Waiting", StringComparison.OrdinalIgnoreCase))
                    {
                        fill(row, 1, StageState.Waiting);
                    }
                    else if (doing == 1)
                    {
                        fill(row, 1, StageState.Running);
                        row.Segments[2] = StageState.Running;
                        row.Joined = true;
                    }
                    else
                    {
                        fill(row, segment, StageState.Running);
                    }

                    row.Caption = stepping ?? (row.Joined ? "Meshing and solving" : s_segmentDoing[segment]);

                    // Only a fallback: a message that already carries an iteration is not edited.
                    if (doing == 1 && run.Iteration.HasValue
                        && row.Caption.IndexOf("iteration", StringComparison.OrdinalIgnoreCase) < 0)
                    {
                        // The iteration is appended only when the caption does not already mention
                        // one.
                        row.Caption += " · iteration " + run.Iteration.Value.ToString("#,0", CultureInfo.InvariantCulture);
                    }

                    // For a running row, the status column shows the time so far.
                    row.Status = elapsed.HasValue ? JobProgress.Duration(elapsed.Value) : string.Empty;
                    break;

                default:
                    fill(row, 0, StageState.Waiting);
                    // A waiting run shows its own message when it has one.
                    row.Caption = stepping ?? "Waiting to start";
                    break;
            }
        }

        /// <summary>
        /// The reason is appended after a dot separator unless it is empty or equals one of the
        /// given words, ignoring case.
        /// </summary>
        static string also(string reason, params string[] words)
        {
            return reason.Length > 0 && !Array.Exists(words, word => string.Equals(reason, word, StringComparison.OrdinalIgnoreCase))
                ? " · " + reason : string.Empty;
        }

        // The whole job's step row, read from the job's own reading. A job that was stopped
        // while its reading still says otherwise is read as cancelled.
        static StageRow platformRow(StageState[] stages, RunReading job, bool stopped)
        {
            // The job's own reading is used unless the stop needs a substitute.
            var overall = job;

            var text = (job.State ?? string.Empty).Trim().ToLowerInvariant();
            if (stopped && text != "completed" && text != "failed"
            && text != "cancelled")
            {
                // The substitute keeps the stage, iteration, message and start time, so readRun
                // places the stop at the right step. It has no completion time, so no duration is
                // shown.
                overall = new RunReading
                {
                    Stage = job.Stage,
                    State = "cancelled",
                    Iteration = job.Iteration,
                    Message = job.Message,
                    StartedAt = job.StartedAt
                };
            }

            var row = readRun(overall);
            // The whole-job row carries no run name.
            row.Name = null;

            if (row.Ready)
            {
                // The platform row takes its download status the same way a ready variation row
                // does.
                fetch(row, stages[Download], row.Status);
            }
            return row;
        }

        /// <summary>
        /// Records the download state on the row, and words the status from it; a download not yet
        /// started keeps the status passed in.
        /// </summary>
        static void fetch(StageRow row, StageState download, string otherwise)
        {
            row.Fetch = download;
            row.Status = download == StageState.Done ? "Downloaded"
                : download == StageState.Failed ? "Download failed"
                : download == StageState.Running ? "Downloading"
                : otherwise;
        }

        /// <summary>
        /// Only failed or stopped rows get wording, taken from the first bar segment holding that
        /// state.
        /// </summary>
        static string ending(StageRow row)
        {
            if (row.State != StageState.Failed && row.State != StageState.Stopped) return string.Empty;
            if (row.Joined) return " while meshing or solving";

            int step = row.Segments == null ? -1 : Array.IndexOf(row.Segments, row.State);
            // E.g. a row stopped in segment 2 gives " while solving".
            return step >= 0 ? " while " + s_segmentDoing[step].ToLowerInvariant() : string.Empty;
        }

        static StageRow singleRow(StageState[] stages)
        {
            // Upload and input file preparation share the first segment of the bar.
            StageState failed = stages[0];
            // The two merged stages differ. Either one failed gives Failed, either one stopped
            // gives Stopped, and any other mix, such as done with waiting, gives Running.
            if (stages[0] != stages[1])
            {
                failed = stages[0] == StageState.Failed || stages[1] == StageState.Failed
                    ? StageState.Failed
                    : (stages[0] == StageState.Stopped || stages[1] == StageState.Stopped ? StageState.Stopped : StageState.Running);
            }

            // The download stage has no segment; it is reported through fetch.
            var segments = new StageState[]
            {
                failed, stages[2], stages[3], stages[4], stages[5]
            };

            var row = new StageRow
            {
                Segments = segments,
                Ready = stages[5] == StageState.Done,
                Status = string.Empty
            };

            int at = Array.FindIndex(row.Segments, s => s != StageState.Done);
            // The row's state is the state of the first segment not done, or Done when all are.
            row.State = at < 0 ? StageState.Done : row.Segments[at];

            if (row.Ready)
            {
                row.State = StageState.Done;
                row.Caption = "Finished";
                fetch(row, stages[Download], "Report ready");
            }
            else if (row.State == StageState.Failed || row.State == StageState.Stopped)
            {
                row.Caption = (row.State == StageState.Failed ? "Failed in " : "Stopped in ") + SegmentNames[at];
                row.Status = "No report";
            }
            else if (row.State == StageState.Running)
            {
                // In the first segment the caption tells upload from preparation by whether the
                // upload is done.
                row.Caption = at > 0
                    ? s_segmentDoing[at]
                    : (stages[0] == StageState.Done ? "Preparing input files" : "Uploading");
            }
            else
            {
                row.Caption = at > 0 ? s_segmentDoing[at] : "Not started yet";
            }

            return row;
        }

        /// <summary>
        /// E.g. fill(row, 3, Running) gives Done, Done, Done, Running, Waiting. A new array
        /// replaces any bar the row had.
        /// </summary>
        static void fill(StageRow row, int at, StageState state)
        {
            row.Segments = new StageState[SegmentNames.Length];
            for (int i = 0; i < row.Segments.Length; i++)
                row.Segments[i] = i < at ? StageState.Done : (i == at ? state : StageState.Waiting);
        }

        // Whether the failure message names a cause worth pointing the user at.
        static bool platformFailure(string message, RunReading job)
        {
            // A timeout message is worded by the platform and is shown as it stands.
            if (message.Length == 0) return false;
            if (message.StartsWith("Job timed out", StringComparison.Ordinal)) return false;

            // A cause is assumed when the job carries a message of its own or the failure message
            // runs over several lines.
            return trimmed(job.Message) != null || message.IndexOfAny(new[] { '\n', '\r' }) >= 0;
        }

        static string trimmed(string message)
        {
            // "Solving..." and "Solving …" both give "Solving"; text that is only whitespace and
            // dots gives null.
            string text = (message ?? string.Empty).Trim().TrimEnd('…', '.').TrimEnd();
            return text.Length == 0 ? null : text;
        }

        public static string Duration(TimeSpan span)
        {
            // Minutes are floored and negatives become 0: 59.9 min gives "59 min", and 125 min
            // gives "2 h 05 min".
            long minutes = (long)Math.Max(0, Math.Floor(span.TotalMinutes));
            return minutes < 1 ? "under 1 min"
                : (minutes < 60 ? minutes + " min" : minutes / 60 + " h " + (minutes % 60).ToString("00", CultureInfo.InvariantCulture) + " min");
        }

        /// <summary>
        /// Like fill, but over the steps, and it also sets the row's overall state.
        /// </summary>
        static void place(StageRow row, int at, StageState state)
        {
            for (int i = 0; i < row.Steps.Length; i++)
                row.Steps[i] = i < at ? StageState.Done : (i == at ? state : StageState.Waiting);
            row.State = state;
        }

        static StageState parse(string value)
        {
            // Matching is exact and case-sensitive. A value such as "completed" reads as waiting.
            switch (value)
            {
                case "Completed": return StageState.Done;
                case "Running": return StageState.Running;
                case "Failed": return StageState.Failed;
                default: return StageState.Waiting;
            }
        }

        static bool allWaiting(StageState[] stages)
        {
            // True only when the reading carried no stage progress at all.
            return Array.TrueForAll(stages, s => s == StageState.Waiting);
        }

        /// <summary>
        /// Assignable, so elapsed times for running work follow whichever clock is set here; the
        /// default is UTC.
        /// </summary>
        public static Func<DateTime> Now = () => DateTime.UtcNow;

        public static string StateWord(StageState state)
        {
            // Waiting has no word, so its cell stays blank.
            switch (state)
            {
                case StageState.Running: return "In progress";
                case StageState.Done: return "Done";
                case StageState.Failed: return "Failed";
                case StageState.Stopped: return "Stopped";
                default: return string.Empty;
            }
        }

        public static string Countdown(JobOutcome outcome, int secondsLeft)
        {
            // Worded only for the outcomes that Rechecks keeps polling; every other outcome gets
            // an empty string.
            return outcome == JobOutcome.Offline
                ? (secondsLeft <= 0 ? "Retrying now…" : "Retrying in " + secondsLeft + " s")
                : outcome == JobOutcome.Checking || outcome == JobOutcome.Running
                    ? (secondsLeft <= 0 ? "Checking now…" : "Next check in " + secondsLeft + " s")
                    : string.Empty;
        }

        /// <summary>
        /// Whether a stop request actually got there, read from what the facility said:
        /// a body of <c>1</c>, or one starting "Status changed to killed".
        /// </summary>
        public static bool StopConfirmed(string result)
        {
            // Trimmed first; the prefix match is ordinal, so its case must match exactly.
            var outcome = (result ?? string.Empty).Trim();
            return outcome == "1" || outcome.StartsWith("Status changed to killed", StringComparison.Ordinal);
        }

        public static string StopFailure(string result)
        {
            // Each listed result gets its own explanation. Anything else, including an empty
            // result, is treated as an unconfirmed stop.
            switch ((result ?? string.Empty).Trim())
            {
                case "-999":
                    return "CoolSim can't reach the simulation facility. Check your internet connection and try again.";

                case "-3":
                case "-5":
                case "job is not live":
                    return "The simulation facility says this job isn't running any more.";

                default:
                    return "The simulation facility didn't confirm the stop, so the job may still be running. "
                        + "Try again, or email support@help-desk.example.";
            }
        }
    }
}
