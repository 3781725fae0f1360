/*
 * Imports a saved component into the current root document. A picked ".xml" file is passed
 * straight to `ImportComm.PerformImport`. Any other file is opened as a zip archive, which is
 * checked so that every entry stays inside a per-command temporary folder. The archive is then
 * extracted there, and its "Object.xml" is imported as XML instead. Any failure during extraction
 * or import shows one error box, and the long-operation end event fires on both paths.
 */
using System;
using System.IO;
using System.IO.Packaging;
using System.IO.Compression;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Guids;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Commands
{
    internal class ImportComponentCommand : ModelCommand
    {
        /// <summary>
        /// Recreated on every run, so no import settings carry over between runs.
        /// </summary>
        private Welvoro.Comm.Guids.ImportComm m_importInfo;

        public ImportComponentCommand()
        {
            CommandKey = "ImportComponent";
            m_dataArgPropertyNames = "TargetPaths";
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            RunResultComm results = new RunResultComm();
            m_importInfo = new ImportComm();
            m_importInfo.ImportInputType = ImportCommInputType.CSO;
            // The object goes into the current model, whose document places it in the room.
            m_importInfo.ParentPath = "$(CurrentRootDocument)";

            ICommBase app = args.Context.CurrentMainApplication;

            OpenFileDialog browseDialog = new OpenFileDialog();
            browseDialog.Title = "Import Object";
            browseDialog.Filter = "CoolSim Object |*.cso;|XML |*.xml";
            

            // The dialog result is not checked; a cancel leaves `FileName` empty, and the test
            // below then skips the import.
            browseDialog.ShowDialog();

            if (browseDialog.FileName != "")
            {
                m_importInfo.InputFilePath = browseDialog.FileName;

                try
                {

                    this.fireStartLongOperationEvent(args.Context);
                    // The test is a substring match, so every file name without ".xml" anywhere in
                    // it is treated as a zip archive.
                    if (browseDialog.FileName.Contains(".xml") == false)
                    {
                        //doing the cso file here.
                        string liveDir = System.IO.Path.Combine(args.Context.CurrentApplication.GetTemporaryDirectory(args.Context), this.GUID);
                        using (ZipArchive zip = PackageZip.OpenRead(m_importInfo.InputFilePath))
                        {
                            // Validation runs before the folder is created and before extraction,
                            // so a rejected archive writes nothing to disk.
                            ensureEntriesStayInside(zip, liveDir);
                            System.IO.Directory.CreateDirectory(liveDir);
                            PackageZip.ExtractAll(zip, liveDir, null);
                        }
                        // The archive must hold "Object.xml" at its root; the import type then
                        // switches from CSO to XML.
                        string objectFile = System.IO.Path.Combine(liveDir, "Object.xml");
                        m_importInfo.InputFilePath = objectFile;
                        m_importInfo.ImportInputType = ImportCommInputType.XML;
                        
                    }

                    m_importInfo.PerformImport(results, args.Context);
                    this.fireEndLongOperationEvent(args.Context);
                }
                catch (Exception e)
                {
                    // Every exception, including a rejected archive entry, ends here and is not
                    // rethrown.
                    Welvoro.Comm.Gui.UtilityControls.DaylightMessageBox.Show("CoolSim couldn't import this component.\nCheck that the file is a CoolSim component file, then try again.", "Import Component", MessageBoxButtons.OK, MessageBoxIcon.Error);
                    this.fireEndLongOperationEvent(args.Context);
                }


            }

            // Raised whether the import succeeded, failed or was cancelled.
            this.RaiseEvent(sender, args.Context);

        }

        /// <summary>
        /// Every entry path is resolved against the folder, and the method throws if any entry
        /// would land outside it.
        /// </summary>
        private static void ensureEntriesStayInside(ZipArchive zip, string directory)
        {
            string basePath = System.IO.Path.GetFullPath(directory);
            if (!basePath.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString(), StringComparison.Ordinal))
            {
                // The trailing separator stops a sibling folder from passing the prefix test, for
                // example "C:\t\abc2\f" against base "C:\t\abc".
                basePath += System.IO.Path.DirectorySeparatorChar;
            }
            foreach (ZipArchiveEntry entry in zip.Entries)
            {
                string target = System.IO.Path.GetFullPath(System.IO.Path.Combine(basePath, entry.FullName));
                // For example, entry "..\x.txt" under base "C:\t\abc\" resolves to "C:\t\x.txt",
                // which lacks the prefix, so the method throws.
                if (!target.StartsWith(basePath, StringComparison.OrdinalIgnoreCase))
                {
                    throw new InvalidDataException("Archive entry lies outside the extraction folder: " + entry.FullName);
                }
            }
        }

    }
}
