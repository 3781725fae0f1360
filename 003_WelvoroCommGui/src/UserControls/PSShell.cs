using System;
using System.Diagnostics;

namespace Welvoro.Comm.Gui.UserControls
{
    /// <summary>
    /// A PowerShell session: each command runs through the PowerShell program of the machine
    /// (powershell, else pwsh) and its output, or why it could not run, goes to Output.
    /// </summary>
    public class PSShell
    {
        private readonly ShellStream m_output = new ShellStream();

        public ShellStream Output => m_output;

        public void WriteStartString()
        {
            m_output.WriteText("PowerShell" + Environment.NewLine);
        }

        public void SendCommand(string command)
        {
            foreach (string program in new[] { "powershell", "pwsh" })
            {
                try
                {
                    ProcessStartInfo info = new ProcessStartInfo(program, "-NoProfile -NonInteractive -Command -")
                    {
                        UseShellExecute = false,
                        RedirectStandardInput = true,
                        RedirectStandardOutput = true,
                        RedirectStandardError = true,
                        CreateNoWindow = true
                    };
                    using (Process process = Process.Start(info))
                    {
                        process.StandardInput.WriteLine(command);
                        process.StandardInput.Close();
                        m_output.WriteText(process.StandardOutput.ReadToEnd());
                        m_output.WriteText(process.StandardError.ReadToEnd());
                        process.WaitForExit();
                    }
                    return;
                }
                catch (System.ComponentModel.Win32Exception)
                {
                    // This program is not installed; try the next one.
                }
            }
            m_output.WriteText("PowerShell is not installed on this machine." + Environment.NewLine);
        }
    }
}
