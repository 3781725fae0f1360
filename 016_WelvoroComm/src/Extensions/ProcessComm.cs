/*
 * Runs an external program on a worker thread and turns its standard output into progress reports.
 * startProcess reads the program, arguments, working directory and redirect options from the data
 * comm, then starts the process with output always redirected. doWork reads that output line by
 * line. A line beginning with a number and a percent sign becomes a progress update carrying the
 * lines collected since the last one; other lines are collected. Cancellation is checked before
 * starting and before each line, and a cancelled run kills the process.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Text.RegularExpressions;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Extensions
{
    // ////////////////////////////////////////////////////
    /// <summary>
    /// Process comm that drives another process and
    /// reports progress
    ///
    /// If process returns percent, we will report progress
    ///
    /// </summary>
    // ////////////////////////////////////////////////////

    public class ProcessComm : ThreadComm
    {
        private StreamReader m_outReader;
        private StreamWriter m_inReader;
        private StreamReader m_errorReader;
        private bool m_redirectInput;
        private bool m_redirectError;

        virtual protected Process startProcess(IContainerComm comm, AsyncOperation asyncOp)
        {
            string processFileName = string.Empty;
            string arguments = string.Empty;
            string workingDir = string.Empty;

            object  objArgs  = comm.GetPropertyOrAtomValue("ProcessArgs");
            if (objArgs is string)
                arguments = (string) objArgs;

            object objFileName = comm.GetPropertyOrAtomValue("ProcessFileName");
            if (objFileName is string)
                processFileName = (string) objFileName;

            object objWorkDir = comm.GetPropertyOrAtomValue("WorkingDir");
            if (objWorkDir is string)
                workingDir = (string) objWorkDir;

            // When a bool value is absent, the redirect flags keep whatever an earlier run on this
            // instance left in them.
            object objInput = comm.GetPropertyOrAtomValue("RedirectInput");
            if (objInput is bool)
                m_redirectInput = (bool) objInput;

            object objError = comm.GetPropertyOrAtomValue("RedirectError");
            if (objError is bool)
                m_redirectError = (bool)objError;

            m_outReader = null;

            // Shell execution is off because redirected streams require it.
            Process process = Process.Start(
                    new ProcessStartInfo(processFileName)
                    {
                        CreateNoWindow = true,
                        ErrorDialog = false,
                        WorkingDirectory = workingDir,
                        UseShellExecute = false,
                        RedirectStandardOutput = true,
                        RedirectStandardInput = m_redirectInput,
                        RedirectStandardError = m_redirectError,
                        Arguments = arguments
                    });

            m_outReader = process.StandardOutput;
            if (m_redirectInput)
                m_inReader = process.StandardInput;
            if ( m_redirectError )
            {
                m_errorReader = process.StandardError;
                // Standard error is drained in the background and its result discarded, so the
                // process is not held up by a full error pipe.
                m_errorReader.ReadToEndAsync();
            }
            return process;
        }

        override protected void doWork(
                    IContainerComm data,
                    AsyncOperation asyncOp)
        {
            try
            {
                if (isTaskCancelled(asyncOp.UserSuppliedState))
                    return;

                Process process = startProcess(data, asyncOp);

                // Read the stream
                string line;
                System.Collections.Generic.List<string> output = new System.Collections.Generic.List<string>();
                while ((!isTaskCancelled(asyncOp.UserSuppliedState))
                        && ((line = m_outReader.ReadLine()) != null))
                {
                    int progressPercent = 0;
                    // The pattern takes the leading digits before a percent sign, so a line like
                    // "37% copied" gives 37.
                    Match match = Regex.Match(line, "^([0-9]+)\\%"); // check for progress
                    if ( match.Success )
                    {
                        progressPercent = int.Parse( match.Groups[1].Value );
                        // Values above 100000 are capped before scaling, which bounds the product
                        // computed below.
                        if (progressPercent > 100000)
                            progressPercent = 100000;
                        else if (progressPercent < 0)
                            progressPercent = 0;

                        // The percent is rescaled to the thread handler's range: 37 becomes 37 *
                        // c_threadMaxPercentSize / 100, truncated to an int. The lines gathered
                        // since the previous report go with it, joined by newlines.
                        progressUpdate(data, (int)(progressPercent * ThreadHandlerComm.c_threadMaxPercentSize / 100.0),
                            output.JoinByString("\n"), asyncOp);

                        output.Clear();
                    }
                    else
                        output.Add(line);
                }

                // Lines collected after the last percent line are not reported. A cancelled run
                // kills the process; otherwise the output reader and the process handle are
                // closed.
                if (isTaskCancelled(asyncOp.UserSuppliedState))
                {
                    process.Kill();
                    m_outReader = null;
                    process = null;
                }
                else
                {
                    m_outReader.Close();
                    process.Close();
                    m_outReader = null;
                }
            }
            catch (Exception e)
            {
                throw e;
            }
        }
    }
}
