using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Security.Cryptography;
using System.Text;

namespace Welvoro.CoolSimRSFLib
{
    /// <summary>
    /// The desktop app's calls to the platform's desktop API. Each call answers with the
    /// values the caller has always read, so the application above this file keeps working
    /// unchanged.
    /// </summary>
    public static class PlatformDesktop
    {
        // ------------------------------------------------------------------- return values

        /// <summary>Unable to login - invalid username/password.</summary>
        public const int WrongPassword = -1;

        /// <summary>The account's compute balance is used up.</summary>
        public const int OutOfHours = -9;

        /// <summary>Files missing.</summary>
        public const int FilesMissing = -11;

        /// <summary>Unable to contact the platform. Try again later.</summary>
        public const int Unreachable = -999;

        /// <summary>The platform answered, but not with what was asked for.</summary>
        public const int NoAnswer = -101;

        /// <summary>Too many attempts - user/ip address temporarily locked.</summary>
        public const int Locked = -429;

        /// <summary>Denied by the platform, and the reason is worth citing. See <see cref="TakeMessage"/>.</summary>
        public const int Refused = -130;

        /// <summary>Signed in, with compute balance left.</summary>
        public const int Compute = 2;

        /// <summary>The platform's address, as named in the messages shown to the user.</summary>
        public const string Host = "app.thermalruns.example";

        /// <summary>Reported by <see cref="Authentication"/> while the platform is limiting attempts from this computer.</summary>
        public const string LockedMessage = "Too many sign-in attempts.\nWait 15 minutes, then try again.";

        // -------------------------------------------------- result downloading and runs

        /// <summary>The run finished, and its report is still being written on the platform.</summary>
        public const int WritingReport = 41;

        /// <summary>
        /// Shown when a finished job's report isn't ready yet: StatusMessage returns it for a
        /// "completed" job without report_ready, and DownloadResults uses it when the archive
        /// download answers 404.
        /// </summary>
        public const string WritingReportMessage = "The run finished. Its report is being written on " + Host + ", which takes "
                                                   + "a few minutes. If it isn't ready within an hour, email support@thermalruns.example.";

        /// <summary>
        /// Fallback reason in DownloadResults when the report isn't ready and StatusMessage has
        /// nothing to say, for example while the job is still solving.
        /// </summary>
        public const string NotFinishedMessage = "The run hasn't finished, so there's no report to download yet.";

        /// <summary>Said when a desktop link is taken: platform jobs have none.</summary>
        public const string NoOnlineReportMessage = "Runs on " + Host + " have no online report. "
                                                   + "Choose Download Report to open this one in CoolSim.";

        /// <summary>Said when a run has no failure results because it ran without CRAC Parameter Variation.</summary>
        public const string NoCracFailureMessage = "This run has no CRAC failure results: it ran on " + Host
                                                  + " without CRAC Parameter Variation. Turn off CRAC Parameter Variation and choose Download Report again.";

        /// <summary>
        /// ThreadStatic gives each thread its own reason, so a refusal set during one thread's call
        /// can't be taken by another thread; most public calls clear it on entry so that an old
        /// reason isn't reported with a new result.
        /// </summary>
        [ThreadStatic] private static string t_message;

        /// <summary>
        /// Why the most recent denying call was refused, for the caller to include in the
        /// error it shows, or null. Taking it clears it.
        /// </summary>
        public static string TakeMessage()
        {
            // Reads the reason and then clears it, so the same reason is handed out at most once.
            var message = t_message;
            t_message = null;
            return message;
        }

        /// <summary>
        /// Forget the signed-in accounts, the jobs and replies held here and any message
        /// not yet taken.
        /// </summary>
        public static void Reset()
        {
            // Everything is cleared under the one lock, so no other thread sees a half-cleared
            // state; resetting s_unreachableUntil lets the next resolve contact the platform again
            // at once.
            lock (s_lock)
            {
                s_accounts.Clear();
                s_moved.Clear();
                s_platformJobs.Clear();
                s_aliases.Clear();
                s_lastStage.Clear();
                s_projectNames.Clear();
                s_runs.Clear();
                s_jobs.Clear();
                s_replies.Clear();
                s_unreachableUntil = DateTime.MinValue;
            }
            // The message is thread-static, so this clears only the calling thread's reason and
            // needs no lock.
            t_message = null;
        }

        // --------------------------------------------------------------- authentication

        /// <summary>
        /// null when the account isn't one on the platform; otherwise the account's code, with
        /// <see cref="WrongPassword"/> for a password the platform rejects.
        /// </summary>
        public static int? Authentication(string user, string password)
        {
            // Cleared first so that a reason left by an earlier call isn't taken as the reason for
            // this sign-in.
            t_message = null;
            // fresh: true skips reuse of a cached, unexpired token, so the platform is asked
            // again; a rejected password and an unexpired lock are still answered from the cache.
            var account = resolve(user, password, fresh: true);
            // Moved is false only for a user who has never signed in successfully in this process
            // and whose sign-in failed now, so a platform user whose sign-in fails still gets a
            // failure code rather than null.
            if (account == null || !account.Moved)
                return null;

            // Locked comes from a 429 on sign-in; the message tells the user to wait before trying
            // again.
            if (account.Code == Locked)
                t_message = LockedMessage;
            // The code is Compute, OutOfHours, WrongPassword, Locked, NoAnswer or Unreachable,
            // depending on how resolve ended.
            return account.Code;
        }

        /// <summary>
        /// <c>"300_1"</c> while the term runs, <c>"301"</c> outside it, and the failure code
        /// when the platform couldn't be asked.
        /// </summary>
        public static string IsUserSubscriber(string user, string password)
        {
            // With fresh: false a token cached less than AccountLife ago is reused without a
            // network call.
            var account = resolve(user, password, fresh: false);
            if (account == null || !account.Moved)
                return null;

            // Unreachable + "" gives the string "-999" that callers expect.
            if (account.Code == Unreachable)
                return Unreachable + "";
            // Any other account without a token (a rejected password, a lock or a reply the
            // platform couldn't give) is reported as "-101".
            if (account.Token == null)
                return "-101";

            // Compares the date part of Now() with the organization's term, with both ends
            // inclusive; for example a term ending today still gives "300_1".
            return InTerm(account.TermStart, account.TermEnd, Now().Date) ? "300_1" : "301";
        }

        /// <summary>
        /// <c>"1"</c> while another run may start, <c>"0"</c> while this account's jobs fill
        /// its concurrency.
        /// </summary>
        public static string UserAllowJobStatus(string user, string password)
        {
            var account = resolve(user, password, fresh: false);
            if (account == null || !account.Moved)
                return null;

            // jobList fills failure with "-999" or "-101" when the list can't be had, and that
            // string is returned as is.
            var jobs = jobList(user, password, out var failure);
            if (jobs == null)
                return failure;

            // HoldsASlot leaves out mesh_review and post_processing, so for example with
            // MaxConcurrent 2, one solving job and one post_processing job count as 1 and the
            // answer is "1".
            int holding = jobs.Count(job => HoldsASlot.Contains(PlatformJson.Text(job, "status")));
            return holding < account.MaxConcurrent ? "1" : "0";
        }

        /// <summary>
        /// The work in hand as the slot count, the running projects' names and a flag per slot.
        /// </summary>
        public static string GetUserRunningJobDetails(string user, string password)
        {
            // Same account check as UserAllowJobStatus; only the shape of the answer differs.
            var account = resolve(user, password, fresh: false);
            if (account == null || !account.Moved)
                return null;

            var jobs = jobList(user, password, out var failure);
            if (jobs == null)
                return failure;

            // The grid lists jobs in the order of the list, which jobList asks for newest first.
            return RunningGrid(jobs, account.MaxConcurrent);
        }

        // -------------------------------------------------- launching a run on the platform

        /// <summary>
        /// null for an account that isn't on the platform, <c>0</c> otherwise. The project's
        /// name is kept for the run that starts it.
        /// </summary>
        public static int? CreateProject(string user, string password, string projectName, string projectId)
        {
            // Cleared so that no reason from an earlier call is taken as this call's reason.
            t_message = null;
            var account = resolve(user, password, fresh: false);
            if (account == null || !account.Moved)
                return null;

            // The name is stored under the normalized GUID, the same key StartSimulation looks it
            // up by; a projectId that isn't a GUID is skipped silently and still gets 0.
            var id = normalId(projectId);
            if (id != null)
                lock (s_lock)
                    s_projectNames[id] = projectName ?? string.Empty;
            // No call reaches the platform here beyond the sign-in in resolve; the project only
            // exists there once StartSimulation sends it.
            return 0;
        }

        /// <summary>
        /// Sends the model, the parameters and the package to the platform as a new run.
        /// <c>0</c> once the run is on the platform; <see cref="Refused"/> with
        /// <see cref="TakeMessage"/> saying why when it isn't.
        /// </summary>
        public static int? StartSimulation(string user, string password, string projectId,
                                           string[] filePath, string[] fileType)
        {
            t_message = null;
            var account = resolve(user, password, fresh: false);
            // The id is normalized before the check, so the same project written in upper case or
            // with braces maps to one key.
            var id = normalId(projectId);
            if (account == null || !account.Moved || id == null)
                return null;

            // Each entry holds the form field name, the file name sent to the platform and the
            // file's bytes.
            var files = new List<Tuple<string, string, byte[]>>();
            // fileType may be shorter than filePath or null; an entry without a type gets a null
            // field and is skipped.
            for (int i = 0; i < (filePath != null ? filePath.Length : 0); i++)
            {
                // Only the "model", "py" and "csp" types are sent; files of any other type are
                // left out without error.
                string field = formField(fileType != null && i < fileType.Length ? fileType[i] : null);
                if (field == null)
                    continue;

                string path = filePath[i];
                // Each file is read fully into memory before anything is sent.
                try { files.Add(Tuple.Create(field, Path.GetFileName(path), File.ReadAllBytes(path))); }
                catch (Exception)
                {
                    // Any read failure, such as a missing or locked file, ends the call with
                    // FilesMissing before the platform is contacted.
                    return FilesMissing;
                }
            }

            string projectName;
            // The name is missing when CreateProject wasn't called for this id, and runForm then
            // sends an empty project_name.
            lock (s_lock)
                s_projectNames.TryGetValue(id, out projectName);

            // call supplies the token and resends once after a 401; the upload uses the longer
            // UploadTimeout.
            var reply = call(user, password, token => PlatformApi.Send(
                HttpMethod.Post, "/api/v1/desktop/runs/", token,
                runForm(id, projectName, files), PlatformApi.UploadTimeout));
            // Cached job replies are dropped so that a status read after the launch asks the
            // platform instead of reusing a reply taken before the run existed.
            forgetReplies();

            // Reached is false both when the platform couldn't be contacted and when call had no
            // token to send with.
            if (!reply.Reached)
                return Unreachable;
            if (reply.Ok)
            {
                // Answer with whatever id the platform returns; an empty one falls back to the project's.
                string job = normalId(PlatformJson.Text(PlatformJson.Parse(reply.Body), "id")) ?? id;
                // The project id is recorded as a platform job, and an alias is kept when the
                // platform's job id differs, so later calls with the project id go to the right
                // job.
                lock (s_lock)
                {
                    s_platformJobs.Add(id);
                    if (job != id)
                        s_aliases[id] = job;
                    // Stage 1 (queued) is stored so that a job failing before its first status
                    // read reports FailureCode 10 rather than a guess.
                    s_lastStage[job] = 1;
                }
                return 0;
            }
            // A 401 here comes after call has already signed in again once, so the password itself
            // is no longer accepted.
            switch (reply.Status)
            {
                case 401: return WrongPassword;
                // A 404 on the runs endpoint is reported as the platform not taking desktop runs
                // yet.
                case 404: return refuse("Runs from the desktop app can't start on " + Host + " yet.\nEmail support@thermalruns.example and we'll sort it out.");
                // A 429 reuses the sign-in lock message, so the user is told to wait.
                case 429: return refuse(LockedMessage);
                case 413: return refuse("This model is too large to send to " + Host + " (the limit is "
                                        + "100 MB).\nEmail support@thermalruns.example and we'll run it for you.");
                default:
                    // Server errors get a retry hint with the HTTP status.
                    if (reply.Status >= 500)
                        return refuse("" + Host + " had a problem starting this run (HTTP " + reply.Status + ").\n"
                                      + "Try again in a few minutes.");
                    // Any other status shows the platform's own error text when ErrorText finds
                    // one, and otherwise a generic message quoting the status.
                    return refuse(PlatformApi.ErrorText(reply.Body)
                                  ?? "" + Host + " didn't take this run (HTTP " + reply.Status + ").\n"
                                     + "Email support@thermalruns.example and mention this code.");
            }
        }

        /// <summary>
        /// Re-running the report step isn't offered for platform runs: a known job is refused
        /// with a message saying so.
        /// </summary>
        public static int? CreatePostProject(string user, string password, string projectId)
        {
            // Cleared so that the only reason left behind is the refusal set below.
            t_message = null;
            string job = platformJobId(user, password, projectId);
            if (job == null)
                return null;

            // The job is fetched first so that a project the platform doesn't know gives null and
            // isn't refused.
            var reply = getJob(user, password, job);
            if (!reply.Reached)
                return Unreachable;
            // 404 means the id isn't a job on the platform, so the caller treats the project as a
            // desktop one.
            if (reply.Status == 404)
                return null;
            if (!reply.Ok)
                return NoAnswer;

            // Every job the platform confirms is refused, and TakeMessage carries the explanation.
            return refuse("Re-running the report step isn't available for runs on " + Host + " yet.\n"
                          + "Run the simulation again instead.");
        }

        // ------------------------------------------------------ monitoring a platform job

        /// <summary>
        /// For <c>status.log</c>: <c>1</c> once the job finished, <c>0</c> once it failed or
        /// was cancelled, <c>-1</c> while it runs or its report is still being written. For any
        /// other file: the job's stage (<see cref="StageCode"/>), or <see cref="WritingReport"/>
        /// while its report is being written.
        /// </summary>
        public static int? GetJobStatus(string user, string password, string projectId, string statusFile)
        {
            t_message = null;
            // platformJobId turns the project id into the platform job id through the alias map,
            // or passes it through for a platform account.
            string job = platformJobId(user, password, projectId);
            if (job == null)
                return null;

            // getJob may answer from a reply cached in the last ReplyLife, so repeated polls
            // within seconds don't reach the platform.
            var reply = getJob(user, password, job);
            if (!reply.Reached)
                return Unreachable;
            if (reply.Status == 404)
                return null;
            if (!reply.Ok)
                return NoAnswer;

            object document = PlatformJson.Parse(reply.Body);
            // A missing status becomes empty, which StageCode treats as a failure.
            string status = PlatformJson.Text(document, "status") ?? string.Empty;

            int stage;
            // Reading and updating the last stage happen under one lock, so two polls can't
            // interleave between the read and the write.
            lock (s_lock)
            {
                // Marks the id as a known platform job, so later calls find it without signing in.
                s_platformJobs.Add(job);
                // Example: a job last seen at stage 3 that now reports "failed" gives
                // FailureCode(3, …) = 30.
                int last = s_lastStage.TryGetValue(job, out var s) ? s : 0;
                stage = StageCode(status, last, PlatformJson.Text(document, "started_at") != null);
                // The last stage of a running job is remembered, so a job that fails later
                // reports the stage it failed in.
                if (NotFinished.Contains(status))
                    s_lastStage[job] = stage;
            }
            // Stores either the per-run list or a job summary for Runs and Job to return.
            keepRuns(job, document);

            // The caller can take the failure reason, the mesh review note or the report-writing
            // message after this call.
            t_message = StatusMessage(document);
            // A completed or partial job whose report_ready is false or missing counts as still
            // writing its report.
            bool writing = (status == "completed" || status == "partial")
                           && !(PlatformJson.Bool(document, "report_ready") ?? false);
            // Example: "completed" with report_ready false gives -1 for status.log, while
            // "completed" with the report ready gives 1.
            if (string.Equals(statusFile, "status.log", StringComparison.OrdinalIgnoreCase))
                return writing ? -1 : StatusCode(status);
            // For any other file, the same job gives WritingReport (41) while the report is
            // written and stage 4 once it's ready.
            return writing ? WritingReport : stage;
        }

        /// <summary>
        /// <c>"1"</c> once the job is cancelled, <c>"-3"</c> when the platform won't cancel it.
        /// </summary>
        public static string KillProjectCSClient(string user, string password, string projectId)
        {
            // Unlike most calls, this one doesn't clear the pending message.
            string job = platformJobId(user, password, projectId);
            if (job == null)
                return null;

            // The cancel request carries an empty JSON object as its body.
            var reply = call(user, password, token => PlatformApi.PostJson(
                "/api/v1/desktop/jobs/" + job + "/cancel/", token, "{}", PlatformApi.CallTimeout));
            // Cached job replies are dropped so that the next status read sees the cancellation.
            forgetReplies();

            if (!reply.Reached)
                return Unreachable + "";
            if (reply.Ok)
                return "1";
            switch (reply.Status)
            {
                // A 400 means the platform declined to cancel this job, reported as "-3".
                case 400: return "-3";
                // 404 means the platform has no such job, so the project is treated as a desktop
                // one.
                case 404: return null;
                default:  return NoAnswer + "";
            }
        }

        /// <summary>
        /// A run on the platform has no online report, so the link is refused with a message
        /// saying so.
        /// </summary>
        public static string DownloadLinkFile(string user, string password, string projectId)
        {
            // Cleared so that the only reason left is the one set below.
            t_message = null;
            string job = platformJobId(user, password, projectId);
            // confirmJob trusts a known id and otherwise asks the platform, so an unknown project
            // gives null rather than a refusal.
            if (job == null || !confirmJob(user, password, job))
                return null;

            // The link is refused with WrongPassword as a string ("-1"), and the real reason goes
            // in the message.
            t_message = NoOnlineReportMessage;
            return WrongPassword + "";
        }

        /// <summary>
        /// Downloads the job's result archive into <paramref name="file"/>. null means the
        /// project isn't a platform job; false means the report can't be had, with
        /// <see cref="TakeMessage"/> saying why. A null file only asks whether the report is ready.
        /// </summary>
        public static bool? DownloadResults(string user, string password, string projectId, string file)
        {
            // A null name makes RunNumber give 0, which asks for the baseline run when the job has
            // runs.
            return DownloadResults(user, password, projectId, file, null);
        }

        /// <summary>
        /// As above; <paramref name="name"/> names a numbered result archive, which asks for that
        /// run's report.
        /// </summary>
        public static bool? DownloadResults(string user, string password, string projectId, string file,
                                             string name)
        {
            t_message = null;
            string job = platformJobId(user, password, projectId);
            if (job == null)
                return null;

            // The job is fetched first to learn whether it exists, whether its report is ready and
            // which runs it has.
            var answer = getJob(user, password, job);
            // A 404 gives null only for a job this process hasn't seen; a known job that now
            // answers 404 falls through to false.
            if (answer.Reached && answer.Status == 404 && !known(job))
                return null;
            // Any other failure, including no contact, gives false with no message.
            if (!answer.Ok)
                return false;
            lock (s_lock)
                s_platformJobs.Add(job);

            var document = PlatformJson.Parse(answer.Body);
            var runs = keepRuns(job, document);

            // With no file, a job without a runs list is refused with the CRAC message rather than
            // being asked about its report.
            if (file == null && runs == null)
            {
                t_message = NoCracFailureMessage;
                return false;
            }
            // report_ready must be exactly true; false or missing both stop here.
            var ready = PlatformJson.Bool(document, "report_ready");
            if (ready != true)
            {
                // The status message explains a failure or mesh review; otherwise the run is
                // described as not finished.
                t_message = StatusMessage(document) ?? NotFinishedMessage;
                return false;
            }
            if (file == null)
                return true;

            // Without runs, the whole job's archive is downloaded.
            string path = "/api/v1/desktop/jobs/" + job + "/result.zip";
            if (runs != null)
            {
                // Example: name "result3.zip" gives run 3, and a null or unnumbered name gives run
                // 0.
                int number = RunNumber(name);
                PlatformRun target = runs.Find(r => r.Run == number);
                // A run that isn't listed or whose own report isn't ready is refused with its
                // label, so the request never reaches the platform.
                if (target == null || !target.ReportReady)
                {
                    t_message = "There's no report for " + RunLabel(target, number) + ": it didn't finish on " + Host + ".";
                    return false;
                }
                // The run number is written with the invariant culture so it is always plain ASCII
                // digits.
                path += "?run=" + number.ToString(CultureInfo.InvariantCulture);
            }

            // Download writes the archive to file; call supplies the token and resends once after
            // a 401.
            var reply = call(user, password, token => PlatformApi.Download(
                path, token, file, PlatformApi.DownloadTimeout));
            // A 404 on the archive is taken as a report still being written; for a run the
            // platform's own error text comes first.
            if (reply.Reached && reply.Status == 404)
                t_message = runs != null ? PlatformApi.ErrorText(reply.Body) ?? WritingReportMessage
                                         : WritingReportMessage;
            // Any other failure gives false and leaves the message as it is, which is null unless
            // a 404 set it.
            return reply.Ok;
        }

        /// <summary>
        /// The runs last reported for this project's job, in run order, or null when none are held.
        /// </summary>
        public static List<PlatformRun> Runs(string projectId)
        {
            // Ids that aren't GUIDs can't have runs held, so they give null at once.
            string id = normalId(projectId);
            if (id == null)
                return null;
            lock (s_lock)
            {
                // The project id is mapped to the platform job id first, since keepRuns stores
                // runs under the job id.
                if (s_aliases.TryGetValue(id, out var onPlatform))
                    id = onPlatform;
                // A copy of the list is returned, so a caller changing it doesn't alter what is
                // held.
                return s_runs.TryGetValue(id, out var runs) ? new List<PlatformRun>(runs) : null;
            }
        }

        /// <summary>
        /// What the platform last said about this project's job, for a job without runs, or null.
        /// </summary>
        public static PlatformRun Job(string projectId)
        {
            // Same lookup as Runs, against the job summaries keepRuns stores for jobs without
            // runs.
            string id = normalId(projectId);
            if (id == null)
                return null;
            lock (s_lock)
            {
                if (s_aliases.TryGetValue(id, out var onPlatform))
                    id = onPlatform;
                // Only jobs without a runs list have a summary; keepRuns removes it once runs
                // appear.
                return s_jobs.TryGetValue(id, out var job) ? job : null;
            }
        }

        public static PlatformRun ParseJob(object job, int lastStage)
        {
            // A missing status becomes empty, which maps to a failed state below.
            string status = PlatformJson.Text(job, "status") ?? string.Empty;
            bool started = PlatformJson.Text(job, "started_at") != null;
            // Finished statuses take the last stage or the failure guess divided by 10, so for
            // example "completed" with last stage 4 gives 40 / 10 = 4 ("graphics"), and with no
            // stage held but started_at present gives 3 ("solve").
            int code = NotFinished.Contains(status) ? StageCode(status, lastStage, started)
                                                    : FailureCode(lastStage, started) / 10;

            string state;
            // The platform's statuses are folded into four states: queued, running, completed,
            // cancelled or failed.
            switch (status)
            {
                case "pending":
                case "queued":
                    state = "queued";
                    break;
                case "partial":
                case "completed":
                    state = "completed";
                    break;
                case "cancelled":
                    state = "cancelled";
                    break;
                case "failed":
                case "unrecorded":
                    state = "failed";
                    break;
                default:
                    // Any status not listed above, such as an unknown one, counts as running only
                    // if NotFinished holds it, so "meshing" is running and an empty status is
                    // failed.
                    state = NotFinished.Contains(status) ? "running" : "failed";
                    break;
            }

            string stage;
            // Stage 1 (queued) and any other code give no stage name.
            switch (code)
            {
                case 4: stage = "graphics"; break;
                case 3: stage = "solve"; break;
                case 2: stage = "mesh"; break;
                default: stage = null; break;
            }

            // Timestamps are parsed as UTC, and missing or unparsable ones become null.
            return new PlatformRun
            {
                Stage = stage,
                State = state,
                Reason = PlatformJson.Text(job, "stop_reason_label"),
                ReportReady = PlatformJson.Bool(job, "report_ready") ?? false,
                Message = PlatformJson.Text(job, "status_message"),
                StartedAt = moment(PlatformJson.Text(job, "started_at")),
                CompletedAt = moment(PlatformJson.Text(job, "completed_at"))
            };
        }

        public static List<PlatformRun> ParseRuns(object job)
        {
            // A job without a "runs" array gives null, which keepRuns takes to mean "keep a job
            // summary instead".
            var entries = PlatformJson.Array(job, "runs");
            if (entries == null)
                return null;

            var runs = new List<PlatformRun>();
            foreach (object entry in entries)
            {
                // Entries without a numeric "run" field are skipped.
                double? run = PlatformJson.Number(entry, "run");
                if (!run.HasValue)
                    continue;

                double? iteration = PlatformJson.Number(entry, "iteration");
                runs.Add(new PlatformRun
                {
                    Run = (int)run.Value,
                    Label = PlatformJson.Text(entry, "label"),
                    Stage = PlatformJson.Text(entry, "stage"),
                    State = PlatformJson.Text(entry, "state"),
                    Iteration = iteration.HasValue ? (long)iteration.Value : (long?)null,
                    Reason = PlatformJson.Text(entry, "reason_label"),
                    ReportReady = PlatformJson.Bool(entry, "report_ready") ?? false,
                    Message = PlatformJson.Text(entry, "message"),
                    StartedAt = moment(PlatformJson.Text(entry, "started_at")),
                    CompletedAt = moment(PlatformJson.Text(entry, "completed_at"))
                });
            }
            // The list is sorted by run number, so callers get the baseline run first.
            runs.Sort((a, b) => a.Run.CompareTo(b.Run));
            // An array whose entries were all skipped counts the same as no array.
            return runs.Count != 0 ? runs : null;
        }

        /// <summary>The number in a <c>result&lt;n&gt;.zip</c> file name, or 0.</summary>
        public static int RunNumber(string name)
        {
            // Directories are stripped, and a null name becomes empty, which gives 0.
            string fileName = Path.GetFileName(name ?? string.Empty);
            int number;
            // Example: "Result12.zip" passes both case-insensitive checks, and the text between
            // the 6-letter prefix and the 4-letter suffix, "12", gives 12; NumberStyles.None turns
            // away signs and spaces.
            if (fileName.StartsWith("result", StringComparison.OrdinalIgnoreCase)
                && fileName.EndsWith(".zip", StringComparison.OrdinalIgnoreCase)
                && int.TryParse(fileName.Substring(6, fileName.Length - 10), NumberStyles.None,
                                CultureInfo.InvariantCulture, out number))
                return number;
            // "result.zip", names with other text, and numbers too large for int all give 0.
            return 0;
        }

        private static string RunLabel(PlatformRun run, int number)
        {
            // The platform's label is used trimmed when it has any text.
            string label = run != null ? run.Label?.Trim() : null;
            if (!string.IsNullOrEmpty(label))
                return label;
            // Example: run 2 without a label is named "Variation 2"; run 0 is the baseline.
            if (number != 0)
                return "Variation " + number;
            return "the baseline";
        }

        private static List<PlatformRun> keepRuns(string id, object job)
        {
            // Parsing happens outside the lock, since it reads only the reply.
            var runs = ParseRuns(job);
            lock (s_lock)
            {
                // Only one of the two stores holds an entry for an id: the runs list when there is
                // one, and the job summary otherwise.
                if (runs == null)
                {
                    s_runs.Remove(id);
                    s_jobs[id] = ParseJob(job, s_lastStage.TryGetValue(id, out var last) ? last : 0);
                }
                else
                {
                    // The summary is removed so that Job no longer reports an outdated state for a
                    // job that now has runs.
                    s_runs[id] = runs;
                    s_jobs.Remove(id);
                }
            }
            return runs;
        }

        // ---------------------------------------------------------------------- versions

        /// <summary>
        /// The newest desktop version the platform offers, or null. <paramref name="downloadUrl"/>
        /// is set only to an https address on the platform's own domain.
        /// </summary>
        public static string LatestVersion(out string downloadUrl)
        {
            // Starts null, so every early return leaves no download address.
            downloadUrl = null;
            // No token is sent, so the version check works without signing in; the short
            // ProbeTimeout keeps it quick.
            var reply = PlatformApi.Get("/api/v1/desktop/version/", null, PlatformApi.ProbeTimeout);
            if (!reply.Ok)
                return null;

            object document = PlatformJson.Parse(reply.Body);
            string latest = PlatformJson.Text(document, "latest")?.Trim();
            // A version that doesn't parse as dotted numbers gives null, so IsNewer never sees it.
            if (string.IsNullOrEmpty(latest) || parts(latest) == null)
                return null;

            Uri uri;
            // The address is set only for https on the platform's domain or one of its subdomains;
            // anything else leaves it null while the version is still returned.
            if (Uri.TryCreate(PlatformJson.Text(document, "download_url")?.Trim(), UriKind.Absolute, out uri)
                && uri.Scheme == Uri.UriSchemeHttps
                && (uri.Host.Equals("thermalruns.example", StringComparison.OrdinalIgnoreCase)
                    || uri.Host.EndsWith(".thermalruns.example", StringComparison.OrdinalIgnoreCase)))
                downloadUrl = uri.AbsoluteUri;
            // The version is returned trimmed.
            return latest;
        }

        public static bool IsNewer(string installed, string latest)
        {
            // Either version failing to parse gives false, so no update is offered.
            int[] have = parts(installed);
            int[] offered = parts(latest);
            if (have == null || offered == null)
                return false;

            // Parts are compared numerically from the left, and missing parts count as 0: "2.1"
            // and "2.1.0" are equal, and "2.9" is older than "2.10".
            for (int i = 0; i < Math.Max(have.Length, offered.Length); i++)
            {
                int mine = i < have.Length ? have[i] : 0;
                int theirs = i < offered.Length ? offered[i] : 0;
                if (mine != theirs)
                    return theirs > mine;
            }
            // Equal versions aren't newer.
            return false;
        }

        // ------------------------------------------------------------------- status codes

        public static bool InTerm(DateTime? termStart, DateTime? termEnd, DateTime today)
        {
            // A missing start or end leaves that side open, and both ends are inclusive.
            if (termStart.HasValue && today < termStart.Value)
                return false;
            // Example: a term ending today still counts as in term.
            return !termEnd.HasValue || today <= termEnd.Value;
        }

        /// <summary><c>1</c> finished, <c>0</c> failed or cancelled, <c>-1</c> otherwise.</summary>
        public static int StatusCode(string status)
        {
            // "partial" counts as finished and "unrecorded" as failed.
            switch (status)
            {
                case "completed":
                case "partial":
                    return 1;
                case "failed":
                case "cancelled":
                case "unrecorded":
                    return 0;
                default:
                    return -1;
            }
        }

        /// <summary>
        /// <c>1</c> queued, <c>2</c> meshing, <c>3</c> solving, <c>4</c> post-processing or done,
        /// <c>60</c> cancelled; a failure gives <see cref="FailureCode"/>.
        /// </summary>
        public static int StageCode(string status, int lastStage, bool started)
        {
            // This gives the desktop stage numbers; mesh_review counts as meshing and
            // post_processing as stage 4.
            switch (status)
            {
                case "pending":
                case "queued":
                    return 1;
                case "meshing":
                // A job waiting for a mesh review still shows as meshing.
                case "mesh_review":
                    return 2;
                case "solving":
                    return 3;
                case "partial":
                case "post_processing":
                case "completed":
                    return 4;
                case "cancelled":
                    return 60;
                default:
                    // "failed", "unrecorded", empty and unknown statuses all go to FailureCode.
                    return FailureCode(lastStage, started);
            }
        }

        /// <summary>
        /// Ten times the stage a job failed in: the last stage seen, or solving for a job that
        /// started and queueing for one that didn't.
        /// </summary>
        public static int FailureCode(int lastStage, bool started)
        {
            // Only the running stages 1 to 4 are ever stored as a last stage, since GetJobStatus
            // stores a stage only while the job is unfinished.
            switch (lastStage)
            {
                case 1: return 10;
                case 2: return 20;
                case 3: return 30;
                case 4: return 40;
                // With no stage held, a job with a started_at time is taken to have failed while
                // solving (30), and any other while queued (10).
                default: return started ? 30 : 10;
            }
        }

        public static string StatusMessage(object job)
        {
            // A missing status gives null, with no message.
            switch (PlatformJson.Text(job, "status"))
            {
                case "failed":
                case "unrecorded":
                {
                    // The platform's status_message comes first, then stop_reason_label, then a
                    // generic failure note.
                    string reason = PlatformJson.Text(job, "status_message")?.Trim();
                    if (string.IsNullOrEmpty(reason))
                        reason = PlatformJson.Text(job, "stop_reason_label")?.Trim();
                    if (!string.IsNullOrEmpty(reason))
                        return reason;
                    return "The run failed on " + Host + ". Email support@thermalruns.example and we'll find out why.";
                }
                // The solve waits until the mesh is reviewed on the platform.
                case "mesh_review":
                    return "The mesh is waiting for a review on " + Host + " before the solve starts.";
                case "completed":
                    // "partial" isn't listed here, so a partial job gets no message even while its
                    // report is still being written.
                    return (PlatformJson.Bool(job, "report_ready") ?? false) ? null : WritingReportMessage;
                default:
                    return null;
            }
        }

        /// <summary>
        /// <c>slots,name_name_...,1_1_0...</c>: one name and one flag per slot, the running
        /// jobs first.
        /// </summary>
        public static string RunningGrid(List<object> jobs, int maxConcurrent)
        {
            // Only unfinished jobs are listed, including mesh_review and post_processing, which
            // HoldsASlot doesn't count.
            var names = new List<string>();
            foreach (object job in jobs ?? new List<object>())
            {
                if (!NotFinished.Contains(PlatformJson.Text(job, "status")))
                    continue;
                // Underscores and commas separate the fields of the answer, so they are turned
                // into spaces, and a name left empty becomes "-".
                string name = (PlatformJson.Text(job, "project_name") ?? string.Empty)
                    .Replace('_', ' ').Replace(',', ' ').Trim();
                names.Add(name.Length == 0 ? "-" : name);
            }

            int running = names.Count;
            // At least one slot is shown, and more than maxConcurrent when more jobs are running.
            int slots = Math.Max(Math.Max(maxConcurrent, running), 1);
            var flags = new List<string>();
            for (int slot = 0; slot < slots; slot++)
            {
                // Example: maxConcurrent 3 with one running job "Hall_A" gives "3,Hall A__,1_0_0".
                flags.Add(slot < running ? "1" : "0");
                if (slot >= running)
                    names.Add(string.Empty);
            }
            // There are always as many names as flags, with empty names for the free slots.
            return slots + "," + string.Join("_", names) + "," + string.Join("_", flags);
        }

        // ------------------------------------------------------------------------ accounts

        private static Account resolve(string user, string password, bool fresh)
        {
            // A blank user or an empty password gives null, so the caller treats it as not a
            // platform account.
            if (string.IsNullOrWhiteSpace(user) || string.IsNullOrEmpty(password))
                return null;

            // The key ignores case and surrounding spaces, so " Alice" and "alice" share a cache
            // entry.
            string key = user.Trim().ToLowerInvariant();
            // The hash ties a cache entry and a file entry to this password without keeping the
            // password itself.
            string hash = hashOf(key, password);
            DateTime now = Now();
            Account account;
            bool moved;
            lock (s_lock)
            {
                // A cached entry for a different password is dropped, so changing the password
                // always reaches the platform.
                if (s_accounts.TryGetValue(key, out account) && account.Hash != hash)
                {
                    s_accounts.Remove(key);
                    account = null;
                }
                moved = s_moved.Contains(key);
                // A cached entry is reused when its password was rejected, when its lock hasn't
                // expired, or, unless fresh is set, when it holds a token younger than
                // AccountLife.
                if (account != null
                    && (account.Rejected
                        || account.Code == Locked && now < account.ExpiresUtc
                        || !fresh && account.Token != null && now < account.ExpiresUtc))
                    return account;
                // A rejection recorded in the file within RejectedLife is reused without a network
                // call, also in a new process.
                if (account == null && rejectedRecently(key, hash, now))
                    return store(key, new Account { Hash = hash, Moved = moved, Rejected = true,
                                                    Code = WrongPassword, ExpiresUtc = DateTime.MaxValue });
                // During the pause, users not known to be on the platform get Unreachable without
                // a network call; any old token is kept.
                if (!moved && now < s_unreachableUntil)
                    return store(key, offline(hash, account != null ? account.Token : null, moved, Unreachable, now));
            }

            // Known platform users get the full CallTimeout, while others get the short
            // ProbeTimeout, so a desktop-only user isn't held up long.
            TimeSpan timeout = moved ? PlatformApi.CallTimeout : PlatformApi.ProbeTimeout;
            string token = account != null ? account.Token : null;
            // A second pass happens only after the platform refuses the stored token on /me.
            for (int attempt = 0; attempt < 2; attempt++)
            {
                if (token == null)
                {
                    // User and password are escaped with Quote before being put in the JSON body.
                    var signIn = PlatformApi.PostJson("/api/v1/desktop/token/", null,
                        "{\"username\":" + PlatformJson.Quote(user.Trim())
                        + ",\"password\":" + PlatformJson.Quote(password) + "}", timeout);
                    // No contact gives Unreachable, a server error gives NoAnswer, and either one
                    // starts the pause for users not known to be on the platform.
                    if (!signIn.Reached || signIn.Status >= 500)
                        return unanswered(key, hash, null, moved, signIn.Reached ? NoAnswer : Unreachable, now);
                    // The lock lasts for the server's Retry-After but at least 60 seconds; store
                    // needs s_lock, so it is taken here.
                    if (signIn.Status == 429)
                        lock (s_lock)
                            return store(key, new Account { Hash = hash, Moved = moved, Code = Locked,
                                                            ExpiresUtc = now.AddSeconds(Math.Max(signIn.RetryAfterSeconds, 60)) });
                    // These statuses count as a wrong password; the rejection is written to the
                    // file and kept in memory until the password changes.
                    if (signIn.Status == 400 || signIn.Status == 401 || signIn.Status == 403)
                        lock (s_lock)
                        {
                            rememberRejected(key, hash, now);
                            return store(key, new Account { Hash = hash, Moved = moved, Rejected = true,
                                                            Code = WrongPassword, ExpiresUtc = DateTime.MaxValue });
                        }
                    // Any other status, or an OK reply without a token, ends as NoAnswer.
                    token = signIn.Ok ? PlatformJson.Text(PlatformJson.Parse(signIn.Body), "token") : null;
                    if (string.IsNullOrEmpty(token))
                        return unanswered(key, hash, null, moved, NoAnswer, now);
                }

                // /me both confirms the token and gives the organization's balance, term and
                // concurrency limit.
                var me = PlatformApi.Get("/api/v1/desktop/me/", token, timeout);
                // Only on the first pass: a second 401 falls to the failure below as NoAnswer.
                if (me.Reached && me.Status == 401 && attempt == 0)
                {
                    // A stored token the platform no longer takes: sign in again.
                    token = null;
                    continue;
                }
                // The token is kept on failure, so a later call can try it again.
                if (!me.Ok)
                    return unanswered(key, hash, token, moved, me.Reached ? NoAnswer : Unreachable, now);

                var organization = PlatformJson.Object(PlatformJson.Parse(me.Body), "organization");
                // A balance of zero or less gives OutOfHours, and a missing balance gives Compute.
                double? balance = PlatformJson.Number(organization, "cu_balance");
                // The limit is at least 1, and a missing value counts as 1, so concurrency checks
                // and the grid always have a slot.
                var signedIn = new Account
                {
                    Hash = hash,
                    Token = token,
                    Moved = true,
                    Code = balance.HasValue && balance.Value <= 0 ? OutOfHours : Compute,
                    ExpiresUtc = now + AccountLife,
                    TermStart = date(PlatformJson.Text(organization, "term_start")),
                    TermEnd = date(PlatformJson.Text(organization, "term_end")),
                    MaxConcurrent = Math.Max(1, (int)(PlatformJson.Number(organization, "max_concurrent_jobs") ?? 1))
                };
                lock (s_lock)
                {
                    // Recording the user as a platform user makes later failures return codes
                    // instead of null, and stops the unreachable pause from applying to them.
                    s_moved.Add(key);
                    // A successful sign-in removes any rejection recorded in the file for this
                    // user.
                    forgetRejected(key);
                    return store(key, signedIn);
                }
            }
            // Kept as the method's final return; each pass of the loop above already returns or
            // continues.
            return unanswered(key, hash, null, moved, NoAnswer, now);
        }

        private static Account unanswered(string key, string hash, string token, bool moved, int code, DateTime now)
        {
            // s_unreachableUntil and the account map are shared, so both are updated under the
            // lock.
            lock (s_lock)
            {
                // Only users not known to be on the platform start the pause; platform users keep
                // trying on every call.
                if (!moved)
                    s_unreachableUntil = now + UnreachablePause;
                return store(key, offline(hash, token, moved, code, now));
            }
        }

        private static Account offline(string hash, string token, bool moved, int code, DateTime now)
        {
            // ExpiresUtc is now, so the entry is never reused as a live token; the next call signs
            // in again unless the pause applies.
            return new Account { Hash = hash, Token = token, Moved = moved, Code = code, ExpiresUtc = now };
        }

        private static Account store(string key, Account account)
        {
            // Callers hold s_lock, since the map is shared.
            s_accounts[key] = account;
            return account;
        }

        // ------------------------------------------------------------------------- calls

        private static PlatformReply call(string user, string password, Func<string, PlatformReply> send)
        {
            // fresh: false lets a recent token be used without a new sign-in.
            var account = resolve(user, password, fresh: false);
            if (account == null || account.Token == null)
            {
                var none = new PlatformReply();
                // Without a token, a rejected or locked account gets a reply that looks like the
                // platform's 401 or 429, so callers show the matching message; anything else looks
                // unreached and becomes Unreachable.
                if (account != null && (account.Rejected || account.Code == Locked))
                {
                    none.Reached = true;
                    none.Status = account.Rejected ? 401 : 429;
                }
                return none;
            }

            var reply = send(account.Token);
            // A 401 means the token is no longer taken, so one new sign-in and one resend are
            // tried.
            if (reply.Reached && reply.Status == 401)
            {
                lock (s_lock)
                {
                    string key = user.Trim().ToLowerInvariant();
                    // The cached account is removed only if it still holds the refused token, so a
                    // token another thread has just renewed is kept.
                    if (s_accounts.TryGetValue(key, out var held) && held.Token == account.Token)
                        s_accounts.Remove(key);
                }
                // Cached replies are dropped along with the refused token.
                forgetReplies();
                // fresh: true makes resolve sign in again instead of returning the same cached
                // token.
                account = resolve(user, password, fresh: true);
                // If the new sign-in gives no token, the original 401 is returned.
                if (account == null || account.Token == null)
                    return reply;
                // The retry uses the new token and its reply is returned as is, even if it is
                // another 401.
                reply = send(account.Token);
            }
            return reply;
        }

        private static PlatformReply getJob(string user, string password, string id)
        {
            return call(user, password, token =>
            {
                // The cache key includes the token, so two users never share a reply for the same
                // job.
                string path = "/api/v1/desktop/jobs/" + id + "/";
                DateTime now = Now();
                lock (s_lock)
                {
                    // The cached reply is served until its expiry, ReplyLife after the request
                    // that fetched it.
                    if (s_replies.TryGetValue(token + " " + path, out var held) && now < held.Item1)
                        return held.Item2;
                }

                // The platform is asked when nothing suitable is cached.
                var reply = PlatformApi.Get(path, token, PlatformApi.CallTimeout);
                // Only successful replies are cached, so a failure is asked again on the next
                // call.
                if (reply.Ok)
                    lock (s_lock)
                        s_replies[token + " " + path] = Tuple.Create(now + ReplyLife, reply);
                return reply;
            });
        }

        private static List<object> jobList(string user, string password, out string failure)
        {
            failure = null;
            var reply = call(user, password, token => PlatformApi.Get(
                "/api/v1/desktop/jobs/?ordering=-created_at", token, PlatformApi.CallTimeout));
            // The failure strings match the Unreachable and NoAnswer codes.
            if (!reply.Reached)
            {
                failure = "-999";
                return null;
            }
            if (!reply.Ok)
            {
                failure = "-101";
                return null;
            }

            object document = PlatformJson.Parse(reply.Body);
            // Accepts either a bare JSON array or a paged object with a "results" array; anything
            // else is NoAnswer.
            var jobs = document as List<object> ?? PlatformJson.Array(document, "results");
            if (jobs == null)
                failure = "-101";
            return jobs;
        }

        private static bool confirmJob(string user, string password, string id)
        {
            // A job already seen needs no request.
            if (known(id))
                return true;
            if (!getJob(user, password, id).Ok)
                return false;
            lock (s_lock)
                s_platformJobs.Add(id);
            return true;
        }

        private static bool known(string id)
        {
            // A platform job id is known either directly or as the target of a project alias.
            lock (s_lock)
                return s_platformJobs.Contains(id) || s_aliases.ContainsValue(id);
        }

        private static string platformJobId(string user, string password, string projectId)
        {
            string id = normalId(projectId);
            if (id == null)
                return null;

            lock (s_lock)
            {
                // The alias comes first, since a project launched from here may map to a different
                // platform job id.
                if (s_aliases.TryGetValue(id, out var onPlatform))
                    return onPlatform;
                if (s_platformJobs.Contains(id))
                    return id;
            }

            // An unseen id is passed through as a job id only for platform users; the platform
            // then decides whether it exists.
            var account = resolve(user, password, fresh: false);
            if (account == null || !account.Moved)
                return null;
            return id;
        }

        private static void forgetReplies()
        {
            lock (s_lock)
                s_replies.Clear();
        }

        private static int refuse(string message)
        {
            t_message = message;
            return Refused;
        }

        private static string normalId(string projectId)
        {
            Guid id;
            // Any GUID format is accepted: with or without braces or hyphens, and in either case.
            if (!Guid.TryParse((projectId ?? string.Empty).Trim(), out id))
                return null;
            // "D" gives the lower-case hyphenated form, so every map uses one spelling per id.
            return id.ToString("D");
        }

        private static string formField(string fileType)
        {
            // Maps desktop file types to the run form's field names; unknown types get null and
            // aren't sent.
            switch (fileType)
            {
                case "model": return "model";
                case "py":    return "para";
                case "csp":   return "package";
                default:      return null;
            }
        }

        private static HttpContent runForm(string id, string projectName, List<Tuple<string, string, byte[]>> files)
        {
            var form = new MultipartFormDataContent();
            // The normalized project id and the name go as text fields ahead of the files.
            form.Add(new StringContent(id), "job_id");
            form.Add(new StringContent(projectName ?? string.Empty), "project_name");
            foreach (var file in files)
            {
                var content = new ByteArrayContent(file.Item3);
                // Each file is sent as binary with its original file name.
                content.Headers.ContentType = new MediaTypeHeaderValue("application/octet-stream");
                form.Add(content, file.Item1, file.Item2);
            }
            return form;
        }

        private static DateTime? date(string text)
        {
            DateTime value;
            // Only exact yyyy-MM-dd dates are taken, with no time part; anything else gives null,
            // which InTerm treats as an open end.
            if (!DateTime.TryParseExact(text, "yyyy-MM-dd", CultureInfo.InvariantCulture, DateTimeStyles.None, out value))
                return null;
            return value;
        }

        private static DateTime? moment(string text)
        {
            DateTime value;
            // Timestamps with an offset are converted to UTC, and those without one are taken as
            // UTC already.
            if (!DateTime.TryParse(text, CultureInfo.InvariantCulture,
                                   DateTimeStyles.AdjustToUniversal | DateTimeStyles.AssumeUniversal, out value))
                return null;
            return value;
        }

        private static int[] parts(string version)
        {
            // A null or empty version splits into one empty piece, which fails to parse, so the
            // result is null.
            string[] pieces = (version ?? string.Empty).Trim().Split('.');
            int[] numbers = new int[pieces.Length];
            for (int i = 0; i < pieces.Length; i++)
            {
                // NumberStyles.None allows digits only, so "1.2-beta" or "1..2" give null.
                if (!int.TryParse(pieces[i], NumberStyles.None, CultureInfo.InvariantCulture, out numbers[i]))
                    return null;
            }
            return numbers;
        }

        private static string hashOf(string key, string password)
        {
            using (var sha = SHA256.Create())
            {
                // SHA-256 over a fixed prefix, the key and the password separated by newlines,
                // written as lower-case hex; equal inputs always give equal hashes, which is all
                // the comparisons need.
                return string.Concat(sha.ComputeHash(Encoding.UTF8.GetBytes("coolsim-desktop\n" + key + "\n" + password))
                                        .Select(b => b.ToString("x2")));
            }
        }

        // ----------------------------------------------------------- rejected sign-ins

        private static string defaultRejectedFile()
        {
            try
            {
                // The file sits in the user's local application data folder; if that path can't be
                // built, null turns off the record.
                return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
                                    "CoolSim", "platform-signin.txt");
            }
            catch (Exception)
            {
                // With a null path, rejections are kept only in memory.
                return null;
            }
        }

        private static List<string[]> rejectedLines()
        {
            var lines = new List<string[]>();
            try
            {
                // A missing file means no rejections are recorded.
                if (RejectedFile != null && File.Exists(RejectedFile))
                {
                    foreach (string line in File.ReadAllLines(RejectedFile))
                    {
                        string[] fields = line.Split('\t');
                        // Only lines with exactly three tab-separated fields (key, hash, Unix
                        // seconds) are kept; others are ignored.
                        if (fields.Length == 3)
                            lines.Add(fields);
                    }
                }
            }
            catch (Exception)
            {
            }
            return lines;
        }

        private static bool rejectedRecently(string key, string hash, DateTime now)
        {
            foreach (string[] fields in rejectedLines())
            {
                long seconds;
                // The first line for this user decides, which is enough since rememberRejected
                // keeps one line per user.
                if (fields[0] == key && fields[1] == hash
                    && long.TryParse(fields[2], NumberStyles.Integer, CultureInfo.InvariantCulture, out seconds))
                {
                    // The stored seconds are Unix time, read back as UTC.
                    DateTime when = DateTimeOffset.FromUnixTimeSeconds(seconds).UtcDateTime;
                    // Example: a rejection 23 hours old still blocks, while one 25 hours old lets
                    // the platform be asked again.
                    return now - when < RejectedLife;
                }
            }
            return false;
        }

        private static void rememberRejected(string key, string hash, DateTime now)
        {
            // Any earlier line for this user is replaced, so the file holds at most one line per
            // user.
            var lines = rejectedLines().Where(fields => fields[0] != key).ToList();
            // Now() gives UTC, and marking it so keeps the conversion from applying the local
            // offset.
            long seconds = new DateTimeOffset(DateTime.SpecifyKind(now, DateTimeKind.Utc)).ToUnixTimeSeconds();
            lines.Add(new[] { key, hash, seconds.ToString(CultureInfo.InvariantCulture) });
            writeRejected(lines);
        }

        private static void forgetRejected(string key)
        {
            var lines = rejectedLines();
            // The file is rewritten only when it holds a line for this user.
            if (lines.Any(fields => fields[0] == key))
                writeRejected(lines.Where(fields => fields[0] != key).ToList());
        }

        private static void writeRejected(List<string[]> lines)
        {
            try
            {
                // A null path turns off the record.
                if (RejectedFile == null)
                    return;
                // The folder is created on first use; any error here is ignored, and the rejection
                // stays in memory only.
                Directory.CreateDirectory(Path.GetDirectoryName(RejectedFile));
                File.WriteAllLines(RejectedFile, lines.Select(fields => string.Join("\t", fields)));
            }
            catch (Exception)
            {
            }
        }

        // ------------------------------------------------------------------------- state

        private static readonly TimeSpan AccountLife = TimeSpan.FromMinutes(10);
        /// <summary>
        /// Once a sign-in fails for a user not known to be on the platform, other such users skip
        /// the network for this long.
        /// </summary>
        private static readonly TimeSpan UnreachablePause = TimeSpan.FromMinutes(10);
        /// <summary>
        /// Long enough to serve repeated polls of one job within a few seconds.
        /// </summary>
        private static readonly TimeSpan ReplyLife = TimeSpan.FromSeconds(5);
        /// <summary>
        /// How long a rejected password stays rejected without being sent again.
        /// </summary>
        private static readonly TimeSpan RejectedLife = TimeSpan.FromHours(24);

        /// <summary>
        /// Statuses of a job that may still change; GetJobStatus remembers stages only for these.
        /// </summary>
        private static readonly string[] NotFinished = { "pending", "queued", "meshing", "mesh_review", "solving", "post_processing" };
        /// <summary>
        /// Statuses that count against the account's concurrency limit in UserAllowJobStatus.
        /// </summary>
        private static readonly string[] HoldsASlot = { "pending", "queued", "meshing", "solving" };

        /// <summary>
        /// Every time read goes through this, so it can be replaced; a replacement must give UTC,
        /// since times are stored and converted as UTC.
        /// </summary>
        public static Func<DateTime> Now = () => DateTime.UtcNow;
        /// <summary>
        /// Can be set to another path, or to null to stop recording rejections on disk.
        /// </summary>
        public static string RejectedFile = defaultRejectedFile();

        /// <summary>
        /// Guards every static collection below and s_unreachableUntil.
        /// </summary>
        private static readonly object s_lock = new object();
        /// <summary>
        /// Keyed by trimmed lower-case user name; one entry per user, replaced whenever the
        /// password changes.
        /// </summary>
        private static readonly Dictionary<string, Account> s_accounts = new Dictionary<string, Account>();
        /// <summary>
        /// Users who have signed in successfully; they keep getting codes instead of null after
        /// later failures.
        /// </summary>
        private static readonly HashSet<string> s_moved = new HashSet<string>();
        /// <summary>
        /// Normalized ids known to be platform jobs, whether project ids or job ids.
        /// </summary>
        private static readonly HashSet<string> s_platformJobs = new HashSet<string>();
        /// <summary>
        /// Project id to platform job id, kept only when the two differ.
        /// </summary>
        private static readonly Dictionary<string, string> s_aliases = new Dictionary<string, string>();
        /// <summary>
        /// Last running stage (1 to 4) seen for each job id.
        /// </summary>
        private static readonly Dictionary<string, int> s_lastStage = new Dictionary<string, int>();
        /// <summary>
        /// Project names from CreateProject, sent with the run.
        /// </summary>
        private static readonly Dictionary<string, string> s_projectNames = new Dictionary<string, string>();
        /// <summary>
        /// Per-run lists for jobs whose reply had runs, keyed by job id.
        /// </summary>
        private static readonly Dictionary<string, List<PlatformRun>> s_runs = new Dictionary<string, List<PlatformRun>>();
        /// <summary>
        /// Summaries for jobs whose reply had no runs, keyed by job id.
        /// </summary>
        private static readonly Dictionary<string, PlatformRun> s_jobs = new Dictionary<string, PlatformRun>();
        /// <summary>
        /// Successful job replies keyed by token and path, with the time they expire.
        /// </summary>
        private static readonly Dictionary<string, Tuple<DateTime, PlatformReply>> s_replies = new Dictionary<string, Tuple<DateTime, PlatformReply>>();
        /// <summary>
        /// Until this time, users not known to be on the platform get Unreachable without a network
        /// call.
        /// </summary>
        private static DateTime s_unreachableUntil = DateTime.MinValue;

        /// <summary>
        /// One user's sign-in outcome as held in s_accounts.
        /// </summary>
        private sealed class Account
        {
            /// <summary>
            /// Hash of the key and password; a mismatch drops the entry.
            /// </summary>
            public string Hash;
            /// <summary>
            /// Null when no token was obtained.
            /// </summary>
            public string Token;
            /// <summary>
            /// Copied from s_moved, or true after a successful sign-in; false makes public calls
            /// return null.
            /// </summary>
            public bool Moved;
            /// <summary>
            /// Set for a wrong password; such an entry is reused until the password changes.
            /// </summary>
            public bool Rejected;
            /// <summary>
            /// The result code Authentication reports.
            /// </summary>
            public int Code;
            /// <summary>
            /// When a token or lock entry stops being reused; offline entries expire at once, and
            /// rejected ones never expire.
            /// </summary>
            public DateTime ExpiresUtc;
            /// <summary>
            /// Organization term dates read from /me; null leaves that end open.
            /// </summary>
            public DateTime? TermStart;
            public DateTime? TermEnd;
            /// <summary>
            /// At least 1, as set from /me.
            /// </summary>
            public int MaxConcurrent = 1;
        }
    }
}
