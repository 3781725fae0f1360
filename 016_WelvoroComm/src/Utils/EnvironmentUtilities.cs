/*
 * Reads environment variables for one scope as a name-to-value dictionary and formats the current
 * call stack as text. The Process scope comes from the runtime's own environment table, while the
 * User and Machine scopes are read straight from their registry keys with expansion turned off, so
 * values such as %SystemRoot%\bin keep their references unresolved.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Diagnostics;
using Microsoft.Win32;

namespace Welvoro.Comm.Utils
{
    public static class EnvironmentUtilities
    {
        public static Dictionary<string, string> GetUnexpandedEnvironmentVariables(
            EnvironmentVariableTarget target)
        {
            // Setup the result container.
            Dictionary<string, string> vars = new Dictionary<string, string>();

            // Any target value other than the three handled cases matches no branch, so an empty
            // dictionary is returned.
            switch (target)
            {
                case EnvironmentVariableTarget.Process:
                    foreach (System.Collections.DictionaryEntry de in Environment.GetEnvironmentVariables(EnvironmentVariableTarget.Process))
                    {
                        // Collect the data we want to use.
                        vars.Add(de.Key.ToString(), de.Value.ToString());
                    }
                    break;
                case EnvironmentVariableTarget.User:
                    string environment = @"Environment\";
                    string volatileEnvironment = @"Volatile Environment\";
                    // Collect the data we want to use.
                    RegistryKey env = Registry.CurrentUser.OpenSubKey(environment);
                    // User variables are gathered from the persistent Environment key first, then
                    // from Volatile Environment; since both go through Add, a name present in both
                    // keys throws ArgumentException.
                    foreach (string value in env.GetValueNames())
                    {
                        // DoNotExpandEnvironmentNames returns expandable values with their %NAME%
                        // references intact, and the empty-string default is used when a value
                        // cannot be found.
                        vars.Add(value, (string)env.GetValue(value, "", RegistryValueOptions.DoNotExpandEnvironmentNames));
                    }
                    RegistryKey volEnv = Registry.CurrentUser.OpenSubKey(volatileEnvironment);
                    foreach (string value in volEnv.GetValueNames())
                    {
                        vars.Add(value, (string)volEnv.GetValue(value, "", RegistryValueOptions.DoNotExpandEnvironmentNames));
                    }
                    break;
                case EnvironmentVariableTarget.Machine:
                    string fullEnv = @"SYSTEM\CurrentControlSet\Control\Session Manager\Environment\";
                    // Collect the data we want to use.
                    RegistryKey fullEnvKey = Registry.LocalMachine.OpenSubKey(fullEnv, false);
                    foreach (string value in fullEnvKey.GetValueNames())
                    {
                        vars.Add(value, (string)fullEnvKey.GetValue(value, "", RegistryValueOptions.DoNotExpandEnvironmentNames));
                    }
                    break;
            }
            return vars;
        }

        /// <summary>
        /// Builds one header line with the frame count and local time, then one "file : line :
        /// method" row per frame, starting with this method itself; without debug symbols the file
        /// is empty and the line is 0.
        /// </summary>
        public static string GetStackTrace(this object obj)
        {
            StringBuilder sb = new StringBuilder();
            StackTrace trace = new StackTrace(true);
            sb.AppendLine(string.Format("Frame Count: {0} on {1}", trace.FrameCount,DateTime.Now));
            for (int i = 0; i < trace.FrameCount; i++)
            {
                StackFrame sf = trace.GetFrame(i);
                sb.AppendLine(string.Format("{0} : {1} : {2}", sf.GetFileName(), sf.GetFileLineNumber(), sf.GetMethod()));
            }
            return sb.ToString();
        }
    }
}
