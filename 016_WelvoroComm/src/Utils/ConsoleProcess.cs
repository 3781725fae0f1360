/*
 * Runs an external program with redirected standard streams and turns its output into events.
 * StartProcess launches the process and starts two background workers that poll stdout and stderr
 * in 1024-character chunks. Each chunk passes through ReportProgress, so OnConsoleOutput fires on
 * the context where the workers were started. Stderr text goes to the same event as stdout. The
 * Exited handler clears the process and stream fields, which makes IsProcessRunning false.
 */
using System;
using System.Diagnostics;
using System.Linq;
using System.Text;
using System.ComponentModel;
using System.IO;
using System.Threading;

namespace Welvoro.Comm.Utils
{
    /// <summary>
    /// Represents an event that is raised when there is console output/input.
    /// </summary>
    public class ConsoleEventArgs : EventArgs
    {
        /// <summary>
        /// The content of the event (e.g. the text that was input/outputed).
        /// </summary>
        public string Content { get; private set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="ConsoleEventArgs"/> class.
        /// </summary>
        public ConsoleEventArgs( )
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ConsoleEventArgs"/> class.
        /// </summary>
        /// <param name="content">The content.</param>
        public ConsoleEventArgs(string content)
        {
            // Content is set only here, and the parameterless constructor leaves it null.
            Content = content;
        }
    }

    /// <summary>
    /// Represents a console process.
    /// </summary>
    public class ConsoleProcess
    {
        /// <summary>
        /// Null until Start succeeds, and null again after the process exits.
        /// </summary>
        private Process consoleProcess;

        /// <summary>
        /// Gets or sets a value indicating whether to show diagnostic information.
        /// </summary>
        [System.ComponentModel.Category("Console Control"),
        System.ComponentModel.Description("Show diagnostic information, such as exceptions.")]
        public bool ShowDiagnostics { get; set; }

        [System.ComponentModel.Category("Console Control"),
        System.ComponentModel.Description("If true, the user can key in input.")]
        public bool IsInputEnabled
        {
            get { return isInputEnabled; }
            set { isInputEnabled = value; }
        }

        [System.ComponentModel.Browsable(false)]
        public bool IsProcessRunning
        {
            get
            {
                // The null check comes first, so a cleared process is never dereferenced.
                return consoleProcess != null && !consoleProcess.HasExited;
            }
        }

        [System.ComponentModel.Browsable(false)]
        public Process CurrentProcess
        {
            get
            {
                return consoleProcess;
            }
        }

        /// <summary>
        /// Occurs when there is output on the console.
        /// </summary>
        public event ConsoleEventHanlder OnConsoleOutput;

        /// <summary>
        /// Occurs when there is input on the console.
        /// </summary>
        public event ConsoleEventHanlder OnConsoleInput;

        int inputStart = -1;

        StreamWriter inputWriter;
        TextReader outputReader, errorReader;
        string currentProcessFileName;
        string currentProcessArguments;
        bool isInputEnabled = true;
        string lastInput;

        /// <summary>
        /// We need background workers to commuicate with all streams as needed.
        /// </summary>
        private BackgroundWorker inputWorker = new BackgroundWorker();
        /// <summary>
        /// This worker reads standard output.
        /// </summary>
        private BackgroundWorker outputWorker = new BackgroundWorker();
        /// <summary>
        /// This worker reads standard error, and its chunks are raised as output events too.
        /// </summary>
        private BackgroundWorker errorWorker = new BackgroundWorker();

        /// <summary>
        /// Initializes a new instance of the <see cref="ConsoleProcess"/> class.
        /// </summary>
        public ConsoleProcess()
        {
            ShowDiagnostics = false;
            IsInputEnabled = true;
           
            // ReportProgress is allowed only with WorkerReportsProgress on. Handlers are attached
            // once here, so starting another process reuses the same workers.
            inputWorker.WorkerReportsProgress = true;
            inputWorker.WorkerSupportsCancellation = true;
            inputWorker.DoWork += inputWorker_DoWork;
            inputWorker.ProgressChanged += inputWorker_ProgressChanged;

            outputWorker.WorkerReportsProgress = true;
            outputWorker.WorkerSupportsCancellation = true;
            outputWorker.DoWork += outputWorker_DoWork;
            outputWorker.ProgressChanged += outputWorker_ProgressChanged;

            errorWorker.WorkerReportsProgress = true;
            errorWorker.WorkerSupportsCancellation = true;
            errorWorker.DoWork += errorWorker_DoWork;
            errorWorker.ProgressChanged += errorWorker_ProgressChanged;

        }

        /// <summary>
        /// Starts the process.
        /// </summary>
        /// <param name="fileName">Name of the file.</param>
        /// <param name="arguments">The arguments.</param>
        public void StartProcess(string fileName, string arguments)
        {
            // Build objects for process and start.
            ProcessStartInfo start = new ProcessStartInfo(fileName, arguments);
            
            // Stream redirection requires UseShellExecute to be false. CreateNoWindow keeps a
            // console window from appearing.
            start.UseShellExecute = false;
            start.ErrorDialog = false;
            start.CreateNoWindow = true;
            start.RedirectStandardError = true;
            start.RedirectStandardInput = true;
            start.RedirectStandardOutput = true;

            consoleProcess = new Process();
            // Without EnableRaisingEvents the Exited event never fires, and the fields would not
            // be cleared.
            consoleProcess.EnableRaisingEvents = true;
            consoleProcess.StartInfo = start;
            consoleProcess.Exited += currentProcess_Exited;
            consoleProcess.OutputDataReceived += currentProcess_OutputDataReceived;
            consoleProcess.ErrorDataReceived += currentProcess_ErrorDataReceived;

            try
            {
                consoleProcess.Start();
            }
            catch (Exception)
            {
                // Clearing the field on a failed start keeps IsProcessRunning false before the
                // exception is rethrown. The stream fields keep their earlier values.
                consoleProcess = null;
                throw;
            }

            currentProcessFileName = fileName;
            currentProcessArguments = arguments;
            inputWriter = consoleProcess.StandardInput;
            // Synchronized wrappers are used because the workers read these readers from their own
            // threads.
            outputReader = TextReader.Synchronized(consoleProcess.StandardOutput);
            errorReader = TextReader.Synchronized(consoleProcess.StandardError);

            // A worker already looping from an earlier start is not restarted. It uses the new
            // reader because it reads the field on every call.
            if (!outputWorker.IsBusy)
                outputWorker.RunWorkerAsync();
            if (!errorWorker.IsBusy)
                errorWorker.RunWorkerAsync();
        }

        void currentProcess_ErrorDataReceived(object sender, DataReceivedEventArgs e)
        {
            string output = e.Data;
        }

        void currentProcess_OutputDataReceived(object sender, DataReceivedEventArgs e)
        {
        }

        /// <summary>
        /// Stops the process.
        /// </summary>
        public void StopProcess()
        {
            if (IsProcessRunning)
            {
                // Kill only ends the process. The state is cleared afterwards by the Exited
                // handler.
                consoleProcess.Kill();
            }
        }

        void currentProcess_Exited(object sender, EventArgs e)
        {
            // This runs on the thread that raises Exited, which need not be the one that started
            // the process.
            inputWriter = null;
            outputReader = null;
            errorReader = null;
            consoleProcess = null;
        }

        #region IProcessEvents Members

        private void FireConsoleOutputEvent(string content)
        {
            // Handlers are invoked synchronously, with a new args object for each chunk.
            if (OnConsoleOutput != null)
                OnConsoleOutput(this, new ConsoleEventArgs(content));
        }

        private void FireConsoleInputEvent(String content)
        {
            if (OnConsoleInput != null)
                OnConsoleInput(this, new ConsoleEventArgs(content));
        }

        #endregion

        #region BackgroundWorker Functions

        private void outputWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            while (!outputWorker.CancellationPending)
            {
                int read = 0;
                char[] output = new char[1024];
                do
                {
                    // Each pass reads up to 1024 characters. The final read of 0 still reports an
                    // empty string before the inner loop stops.
                    StringBuilder rt = new StringBuilder();

                    // Read data in chunks.
                    read = outputReader.Read(output, 0, 1024);
                 
                    // Convert the data to string.
                    rt.Append(output, 0, read); 
                    
                    // Display the output.
                    outputWorker.ReportProgress(0, new OutputEvent() { Output = rt.ToString() });
                    
                }
                while (read > 0);
                // Once the stream gives no data, the worker sleeps 200 ms and reads again until
                // cancellation is requested.
                Thread.Sleep(200);
            }
        }

        private void inputWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            while (!inputWorker.CancellationPending)
            {
                int read = 0;
                char[] output = new char[1024];
                do
                {
                    StringBuilder rt = new StringBuilder();

                    // Read data in chunks.
                    read = outputReader.Read(output, 0, 1024);

                    // Convert the data to string.
                    rt.Append(output, 0, read);

                    // Display the output.
                    inputWorker.ReportProgress(0, new OutputEvent() { Output = rt.ToString() });

                }
                while (read > 0);
                Thread.Sleep(200);
            }
        }

        private void inputWorker_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
        }

        private void outputWorker_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            // Only OutputEvent payloads are forwarded, and anything else is ignored.
            if (e.UserState is OutputEvent)
            {
                OutputEvent output = e.UserState as OutputEvent;
                FireConsoleOutputEvent(output.Output);
            }
        }

        private void errorWorker_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            if (e.UserState is ErrorEvent)
            {
                ErrorEvent output = e.UserState as ErrorEvent;
                // Error text is raised through OnConsoleOutput, so listeners cannot tell it apart
                // from standard output.
                FireConsoleOutputEvent(output.Error);
            }
        }

        private void errorWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            while (!errorWorker.CancellationPending)
            {
                int read = 0;
                char[] output = new char[1024];
                do
                {
                    // This loop works like the stdout one, with errorReader and ErrorEvent
                    // payloads.
                    StringBuilder rt = new StringBuilder();

                    // Read data in chunks.
                    read = errorReader.Read(output, 0, 1024);

                    // Convert the data to string.
                    rt.Append(output, 0, read);

                    // Display the output.
                    errorWorker.ReportProgress(0, new ErrorEvent() { Error = rt.ToString() });

                }
                while (read > 0);
                Thread.Sleep(200);
            }
        }
        #endregion

        /// <summary>
        /// Progress payload that wraps one stdout chunk.
        /// </summary>
        internal class OutputEvent
        {
            public string Output { get; set; }
        }

        /// <summary>
        /// Progress payload that wraps one stderr chunk.
        /// </summary>
        internal class ErrorEvent
        {
            public string Error { get; set; }
        }
    }
}
