/*
 * Runs an external console program as a background process step and turns its standard output into
 * progress reports. doWork reads the program name, arguments and working directory from the data
 * container, starts the process with its output redirected, and reads that output line by line. A
 * line that starts with a number and a percent sign becomes a progress update carrying the text
 * lines gathered since the previous update. Cancellation is checked before the start and before
 * each line, and a cancelled run kills the process. Any exception is caught and ignored, so a
 * failure ends the step without a report.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Text.RegularExpressions;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using System.IO;

namespace Welvoro.Comm.Extensions
{
    using Base;

    public class ConsoleProcessComm : ProcessComm
    {
        protected override void doWork(IContainerComm data, AsyncOperation asyncOp)
        {
            try
            {
                // Returns before any process starts if the task is already cancelled.
                if(isTaskCancelled(asyncOp.UserSuppliedState))
                {
                    return;
                }

                string procName = string.Empty;
                string procArgs = string.Empty;
                string workingDir= string.Empty;
                bool redirInput=true;
                bool redirError=true;

                // A value that is missing or is not a string leaves the empty default in place.
                object procArgsObj = data.GetPropertyOrAtomValue("ProcessArgs");
                if(procArgsObj is string)
                {
                    procArgs = (string)procArgsObj;
                }
                
                object procNameObj = data.GetPropertyOrAtomValue("ProcessFileName");
                if(procNameObj is string)
                {
                    procName = (string)procNameObj;
                }

                object workingDirObj = data.GetPropertyOrAtomValue("WorkingDir");
                if(workingDirObj is string)
                {
                    workingDir = (string)workingDirObj;
                }

                StreamReader readerOut = null;
                
                Process p = Process.Start(new ProcessStartInfo(procName)
                {
                    CreateNoWindow = true,
                    ErrorDialog = false,
                    WorkingDirectory = workingDir,
                    UseShellExecute = false,
                    RedirectStandardOutput = true,
                    RedirectStandardInput = redirInput,
                    RedirectStandardError = redirError,
                    Arguments = procArgs
                });
                
                // Standard error is read asynchronously into a handler that discards it. This
                // keeps the child from stalling on a full error pipe while standard output is read
                // synchronously.
                if(redirError)
                {
                    p.ErrorDataReceived += (s, e) => { };
                    p.BeginErrorReadLine();
                }

                readerOut = p.StandardOutput;

                List<string> output = new List<string>();
                string line;
                while (!isTaskCancelled(asyncOp.UserSuppliedState) && 
                        (line = readerOut.ReadLine()) != null)
                {
                    int percent = 0;
                    // Only digits at the very start followed by % count. For example, "42% done"
                    // gives 42, and any other line is kept as message text.
                    Match m = Regex.Match(line,@"^([0-9]+)\%");
                    if(m.Success)
                    {
                        percent = int.Parse(m.Groups[1].Value);
                        if(percent >100000)
                        {
                            percent = 100000;
                        }
                        else if(percent <0)
                        {
                            percent = 0;
                        }

                        // Scales the percentage to the thread handler's range: 42 becomes 42 *
                        // c_threadMaxPercentSize / 100. The buffered lines are sent joined by
                        // newlines and then cleared, so lines after the last percent line are not
                        // sent.
                        progressUpdate(data, (int)(percent * Containers.ThreadHandlerComm.c_threadMaxPercentSize / 100.0), StringUtilities.JoinByString(output, "\n"), asyncOp);
                        output.Clear();
                    }
                    else
                    {
                        output.Add(line);
                    }

                }

                if(isTaskCancelled(asyncOp.UserSuppliedState))
                {
                    // On cancellation the process is killed instead of being read to the end.
                    p.Kill();
                    readerOut = null;
                    p = null;
                    return;
                }
                
                // Reached only when the output ended without cancellation.
                readerOut.Close();
                p.Close();
                

                readerOut = null;
            }
            catch(Exception)
            {
                
            }
        }
    }
}
