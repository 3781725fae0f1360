using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Reflection;

namespace Welvoro.Comm.AtomLists
{
    /// <summary>
    /// This class works with group of files, so that multiple files are deposited at a certain place when copy is called.
    /// </summary>
    public class FileGroupingComm : AtomList<FileComm, string>, IFileGroupingComm
    {
        /// <summary>
        /// The place the temporary directory should be (if specified).
        /// </summary>
        [StateProperty(FieldTypes.String50), Category("FilterComm"), Description("")]
        public virtual string TemporaryArea { get { return m_tempArea; } set { m_tempArea = value; } }

        /// <summary>
        /// Specified a user specified, manual directory root for the target.
        /// </summary>
        [StateProperty(FieldTypes.Text), Category("FilterComm"), Description("")]
        public virtual string ManualRoot { get { return m_manualRoot; } set { m_manualRoot = value; } }

        /// <summary>
        /// The path segment that defines the inner target directory.
        /// </summary>
        [StateProperty(FieldTypes.Text), Category("FileGroupingComm"), Description("")]
        public virtual string PathSegment { get { return m_pathSegment; } set { m_pathSegment = value; } }

        /// <summary>
        /// Provides information for where to find these files.
        /// </summary>
        [StateProperty(FieldTypes.String50), Category("FileGroupingComm"), Description("")]
        public virtual FileDirectoryAreas TargetDirectory { get { return m_targetDirectory; } set { m_targetDirectory = value; } }

        /// <summary>
        /// Implies the use of a local immediate children call to be used to get all atoms of this type.
        /// </summary>
        public override System.Collections.Generic.List<FileComm> Atoms => this.GetCommChildren<FileComm>(false);

        /// <summary>
        /// The constructor for this class, just initializes some local variables.
        /// </summary>
        public FileGroupingComm()
            : base()
        {
            // By default each group's folder is named after the group, because the segment runs as
            // a template against this node.
            m_pathSegment = "$(Name)";
        }

        /// <summary>
        /// Initializes the file group.
        /// </summary>
        /// <param name="context">The context in which to work</param>
        [LaunchableMethod("FileGroupingComm")]
        public virtual void InitializeFileGroup(ICommContext context)
        {
        }

        /// <summary>
        /// Gets the segment that defines the path to the output files for the group.
        /// </summary>
        /// <param name="context">The context that applies.</param>
        /// <returns>The current segment (used with any of the copy or zip operations).</returns>
        [LaunchableMethod("FileGroupingComm")]
        public virtual string GetSegment(ICommContext context)
        {
            // Sets the current node on the caller's context and does not restore it, so the effect
            // persists after the call.
            context.CurrentNode = this;
            return TemplateComm.RunTemplate(PathSegment, context);
        }

        /// <summary>
        /// Zips out the files in this file group.
        /// </summary>
        /// <param name="directoryToSave">The directory to save the zip file in.</param>
        [LaunchableMethod("FileGroupingComm")]
        public virtual void ZipGroup(string directoryToSave, ICommContext context)
        {
            if (!Directory.Exists(directoryToSave))
            {
                Directory.CreateDirectory(directoryToSave);
            }

            // Entries are stored under the segment folder inside the archive. For example, a
            // segment of "Set1" and a file named a.txt give the entry Set1\a.txt.
            using (var archive = PackageZip.CreateNew(System.IO.Path.Combine(directoryToSave, Name + ".zip")))
            {
                string segment = GetSegment(context);
                foreach (FileComm file in this.Atoms)
                {
                    // Each file is opened for reading and passed to PackageZip, which this method
                    // does not dispose.
                    PackageZip.AddStream(archive, System.IO.Path.Combine(segment, file.Value), File.OpenRead(file.FullPath), null, 0, 0);
                }
            }
        }

        /// <summary>
        /// Copies the files to a directory.
        /// </summary>
        /// <param name="directoryToCopyTo">The directory to copy the grouping of files to.</param>
        [LaunchableMethod("FileGroupingComm")]
        public virtual void CopyGroup(string directoryToCopyTo, ICommContext context)
        {
            string segment = GetSegment(context);
            string inner = System.IO.Path.Combine(directoryToCopyTo, segment);
            if (!Directory.Exists(inner))
            {
                Directory.CreateDirectory(inner);
            }

            foreach (FileComm file in this.Atoms)
            {
                file.CopyFile(inner, context);
            }
        }

        public virtual void CopyGroupAndOpen(string directoryToCopyTo, string fileToOpen, ICommContext context)
        {
            CopyGroupAndOpen(directoryToCopyTo, fileToOpen, "", "", context);
        }

        /// <summary>
        /// Copies the files to a directory and opens one of the copied files via shell.
        /// </summary>
        /// <param name="directoryToCopyTo">The directory to copy the grouping of files to.</param>
        /// <param name="fileToOpen">The file to open from the set of copied files.</param>
        /// <param name="programToLaunch">Specifies the program to launch (if any), ignored if the string is empty.</param>
        /// <param name="programArgs">The command line arguments to the program, if any. Ignored if the string is empty.</param>
        [LaunchableMethod("FileGroupingComm")]
        public virtual void CopyGroupAndOpen(string directoryToCopyTo, string fileToOpen, string programToLaunch, string programArgs, ICommContext context)
        {
            string segment = GetSegment(context);
            string inner = System.IO.Path.Combine(directoryToCopyTo, segment);
            if (!Directory.Exists(inner))
            {
                Directory.CreateDirectory(inner);
            }

            string file = string.Empty;
            foreach (FileComm entry in this.Atoms)
            {
                entry.CopyFile(inner, context);
                // Matching is exact and case-sensitive against the stored value; if several files
                // match, the last one wins.
                if (entry.Value == fileToOpen)
                {
                    file = System.IO.Path.Combine(inner, entry.Value);
                }
            }

            if (!string.IsNullOrEmpty(file))
            {
                if(!string.IsNullOrEmpty(programToLaunch))
                {
                    // programArgs is a format string in which {0} becomes the full path of the
                    // copied file, for example "\"{0}\"".
                    Process.Start(programToLaunch, string.Format(programArgs, file));
                }
                else
                {
                    Process.Start(file);
                }
            }
        }

        /// <summary>
        /// Handles retrieving the Temporary Directory.
        /// </summary>
        /// <returns>The temporary directory to use for this file.</returns>
        [LaunchableMethod("FileGroupingComm")]
        public virtual string GetTemporaryDirectory(ICommContext context)
        {
            string newVal = context.CurrentApplication.GetTemporaryDirectory(context);
            if (!string.IsNullOrEmpty(TemporaryArea))
            {
                newVal = System.IO.Path.Combine(newVal, TemporaryArea);
            }

            return newVal;
        }

        /// <summary>
        /// Returns the directory for this file. If PathSegements is not empty, then it returns the directory
        /// along with the path segments combined together.
        /// </summary>
        /// <param name="context">The context that applies.</param>
        /// <returns>The directory to consider for this file.</returns>
        [LaunchableMethod("FileGroupingComm")]
        public virtual string GetDirectory(ICommContext context)
        {
            string directory = string.Empty;
            switch (TargetDirectory)
            {
                // The default area uses the nearest package, or the parent group when nested, so
                // nested groups build on their parent's directory. It falls back to the session
                // directory when there is no package.
                case default(FileDirectoryAreas):
                    IPackageComm package = this.GetNextParentByType<IPackageComm>();
                    if (package == null)
                    {
                        directory = context.CurrentApplication.GetSessionDirectory(context);
                    }
                    else
                    {
                        directory = !(this.Parent is IFileGroupingComm) ? package.GetDirectory(true, context) : (this.Parent as IFileGroupingComm).GetDirectory(context);
                    }
                    break;

                case FileDirectoryAreas.Application:
                    directory = context.CurrentApplication.GetApplicationDirectory(context);
                    break;

                case FileDirectoryAreas.Working:
                    directory = context.CurrentApplication.GetWorkingDirectory(context);
                    break;

                case FileDirectoryAreas.Manual:
                    if (!string.IsNullOrEmpty(ManualRoot))
                    {
                        directory = ManualRoot;
                    }
                    else
                    {
                        directory = context.CurrentApplication.GetSessionDirectory(context);
                    }
                    break;

                case FileDirectoryAreas.Libraries:
                    directory = System.IO.Path.Combine(context.CurrentApplication.GetWorkingDirectory(context), "Libraries");
                    break;

                case FileDirectoryAreas.ApplicationLibraries:
                    directory = System.IO.Path.Combine(context.CurrentApplication.GetWorkingDirectory(context), "ApplicationLibraries");
                    break;

                case FileDirectoryAreas.Install:
                    // This is the folder that holds the entry assembly file.
                    directory = System.IO.Path.GetDirectoryName(Assembly.GetEntryAssembly().Location);
                    break;

                case FileDirectoryAreas.ReportManual:
                    directory = context.CurrentApplication.GetReportDirectory(context);
                    break;

                default:
                    directory = context.CurrentApplication.GetSessionDirectory(context);
                    break;
            }

            // The segment template runs on every call, so any placeholders it contains are
            // resolved afresh each time.
            string path = GetSegment(context);
            if (!string.IsNullOrEmpty(path))
            {
                directory = System.IO.Path.Combine(directory, path);
            }

            return directory;
        }

        /// <summary>
        /// Gets a instance of the Atom Type, appends it to, and returns it with the list.
        /// </summary>
        /// <returns>The new item.</returns>
        public override FileComm CreateAndAppend()
        {
            FileComm file = new FileComm();
            this.Add(file);
            return file;
        }

        /// <summary>
        /// The internal path segment that determines the output directory inside of the directory specified.
        /// </summary>
        private string m_pathSegment;

        /// <summary>
        /// A manual root if TargetLocation is manual, otherwise this property has no meaning.
        /// </summary>
        private string m_manualRoot;

        /// <summary>
        /// The value of the user specified target location.
        /// </summary>
        private FileDirectoryAreas m_targetDirectory;

        /// <summary>
        /// The temporary area specifier (if any) for this file.
        /// </summary>
        private string m_tempArea;
    }
}
