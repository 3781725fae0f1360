/*
 * Lets the user pick a CSV file of rack heat loads, parses it with `HeatLoadCsv.Read` and hands
 * the result to `CSVImporter.Upload` for the current context. A cancelled dialog or an I/O or
 * access failure stops the import before anything is uploaded.
 */
using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Utility;
using System.IO;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Commands
{
    //<summary>Imports a CSV file that sets heat load of racks</summary>
    internal class ImportCSVCommand : ModelCommand
    {
        public ImportCSVCommand()
        {
            CommandKey = "ImportCSV";
            m_dataArgPropertyNames = "TargetPaths";
        }

        public override void Run(ICommBase caller, CommandEventArgs args)
        {
            string path = openCSVFile();
            if (path == null) { return; }  // user canceled file searching window

            HeatLoadCsv csv;
            try
            {
                // `FileShare.ReadWrite` allows reading a file that another process still has open
                // for writing.
                using (FileStream stream = new FileStream(path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
                using (StreamReader reader = new StreamReader(stream))
                {
                    csv = HeatLoadCsv.Read(reader);
                }
            }
            catch (Exception exception) when (exception is IOException || exception is UnauthorizedAccessException)
            {
                string fileName = System.IO.Path.GetFileName(path);  // 'path' means the file to read.
                DaylightMessageBox.Show($"Couldn't read {fileName}\n{exception.Message}", "Import Rack Heat Loads", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            // Reached only when the whole file was read and parsed.
            new CSVImporter().Upload(csv, args.Context);
        }
        //<summary>Opens CSV file explorer, returns file path, may be null</summary>
        private string openCSVFile()
        {
            const string title = "Import Rack Heat Loads: a rack or row name, then kW per rack";
            const string filter = "CSV files (*.csv)|*.csv|All files (*.*)|*.*";

            using (OpenFileDialog dialog = new OpenFileDialog())
            {
                dialog.Title = title;
                dialog.Filter = filter;

                // Both Cancel and closing the window return null, which `Run` treats as a cancel.
                if (dialog.ShowDialog() != DialogResult.OK) { return null; }
                return dialog.FileName;
            }
        }
    }
}
