/*
 * Keeps a library of items in a zip named LibraryItems.zip, in a folder for each product and
 * library under the working directory. SaveItems builds a new zip in a temp file. It carries over
 * the old archive entries, backs up the previous CurrentState.xml, moves items older than
 * ArchiveInTicks into a temporary archive library that becomes its own entry, and writes the
 * remaining state as CurrentState.xml. finalizeSavedLibrary then copies the temp zip over the real
 * one. LoadItems reads only CurrentState.xml back into State. m_progressStartedAt, set at the
 * start of each save or load, is the base for the progress callbacks.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;
using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Text;

namespace Welvoro.Comm.Containers
{
    /// <summary>
    /// Library of items stored in a zip archive in the working directory, moving items older than a set age into archives
    /// </summary>
    public class ApplicationLibraryComm<T> : GuidComm, IApplicationLibraryComm<T>
        where T : IGuidComm
    {
        #region Fields

        /// <summary>
        /// Reporter percentage when a save or load starts. Both progress callbacks pass it to
        /// UpdateProgress as the base, so zip progress is counted from where the operation began.
        /// </summary>
        protected long m_progressStartedAt;
        protected int m_collectionSize;
        /// <summary>
        /// Caps how many of the last children GetCurrentItems returns.
        /// </summary>
        protected int m_maximumItems;
        /// <summary>
        /// Age in ticks after which SaveItems moves an item into the archive, compared against the
        /// item's ModificationDate.
        /// </summary>
        protected long m_archiveInTicks;
        /// <summary>
        /// Set to true on the temporary library that SaveItems creates to hold the moved items.
        /// </summary>
        protected bool m_isArchive;

        /// <summary>
        /// These four are marked as state properties, so assigning State in LoadItems can overwrite
        /// them. LoadItems saves and restores the first three around that assignment.
        /// </summary>
        [StateProperty(FieldTypes.Integer)]
        public virtual int CollectionSize
        {
            get { return m_collectionSize; }
            set { m_collectionSize = value; }
        }

        [StateProperty(FieldTypes.Integer)]
        public virtual int MaximumItems
        {
            get { return m_maximumItems; }
            set { m_maximumItems = value; }
        }

        [StateProperty(FieldTypes.Long)]
        public virtual long ArchiveInTicks
        {
            get { return m_archiveInTicks; }
            set { m_archiveInTicks = value; }
        }

        [StateProperty(FieldTypes.Boolean)]
        public virtual bool IsArchive
        {
            get { return m_isArchive; }
            set { m_isArchive = value; }
        }

        #endregion

        #region Constructor
        /// <summary>
        /// Default constructor
        /// </summary>
        public ApplicationLibraryComm()
        {
            m_collectionSize = 100;
            m_maximumItems = 1000;
            // 100 days. With this default, an item last modified 101 days before a save is
            // archived, while one modified 99 days before stays.
            m_archiveInTicks = new TimeSpan(100, 0, 0, 0).Ticks;   
        }

        #endregion

        #region Public Methods
        /// <summary>
        /// Set to the temp zip only once SaveItems has finished building it. finalizeSavedLibrary
        /// copies it to m_curFullPath and then clears both.
        /// </summary>
        protected string m_curSaveFileName = "";
        protected string m_curFullPath = "";

        public override bool CanAddObject(ICommBase itemComm)
        {
            // Only children of the element type T can be added.
            return itemComm is T;
        }

        public virtual void SaveItems(ICommContext context)
        {
            // Saves with progress reporting on, and with cleanup errors reported as messages.
            SaveItems(true, context);
        }

        /// <summary>
        /// Save the items to the library archive on disk, archiving the older items
        /// </summary>
        [LaunchableMethod("ApplicationLibrary")]
        public virtual void SaveItems(bool report, ICommContext context)
        {
            // A missing working directory only adds a warning: to this library's own Messages
            // child when it has one, otherwise to the application's startup messages. The save
            // then goes on.
            if (!System.IO.Directory.Exists(context.CurrentApplication.GetWorkingDirectory(context)))
            {
                IMessageComm lcMsg = MessageComm.CreateNewMessage(MessageKey.Warning, "No Working Directory", "Cannot find working directory:\n \"" + context.CurrentApplication.GetWorkingDirectory(context) + "\".", 5);
                if (Contains("Messages"))
                    ((MessageLibrary)this["Messages"]).Add(lcMsg);
                else
                    context.CurrentApplication.StartupMessages.Add(lcMsg);
            }

            m_progressStartedAt = (long)context.CurrentReporter.PercentValue;

            string lcFolder = System.IO.Path.Combine(context.CurrentApplication.GetWorkingDirectory(context), "ApplicationLibraries");
            if (!System.IO.Directory.Exists(lcFolder))
                System.IO.Directory.CreateDirectory(lcFolder).Attributes = default(FileAttributes);
            // Each library gets its own folder, named from the parent's product name and this
            // library's Name, so Parent must be an IApplicationComm or the cast throws.
            string lcSpecificFolder = System.IO.Path.Combine(lcFolder, ((IApplicationComm)Parent).GetProductName() + "_" + Name);
            if (!System.IO.Directory.Exists(lcSpecificFolder))
                System.IO.Directory.CreateDirectory(lcSpecificFolder).Attributes = default(FileAttributes);
            m_curFullPath = System.IO.Path.Combine(lcSpecificFolder, "LibraryItems.zip");
            ZipArchive archive = null;
            ZipArchive srcArchive = null;
            StateBuilder currentStateSB = null;
            FileStream currentStateStream = null;
            string tempXmlFile = String.Empty;
            string stateTempDir = String.Empty;
            StateBuilder archiveSB = null;
            StateBuilder storageNB = null;
            IApplicationLibraryComm archiveLib = null;
            List<IGuidComm> movedItems = new List<IGuidComm>();

            // Create the zip archive in the temp folder
            string tempSaveFile = System.IO.Path.GetTempFileName();
            // The new zip is built in a temp file, so the existing LibraryItems.zip stays
            // untouched until the whole archive has been written and disposed.
            try
            {
                PackageZip.ZipProgress rsa = null;
                PackageZip.ZipProgress sa = null;
                archive = PackageZip.CreateNew(tempSaveFile);
                // First save, with no previous zip to copy from. Progress callbacks are attached
                // only when report is set.
                if (!System.IO.File.Exists(m_curFullPath))
                {
                    if (report)
                    {
                        rsa = new PackageZip.ZipProgress(reportExtractProgress);
                        sa = new PackageZip.ZipProgress(reportSaveProgress);
                    }
                    currentStateSB = new StateBuilder();
                    currentStateSB.InitiateStateAsStringInMemory(context);
                    GetState(currentStateSB, StateTypes.Storage, report ? context.CurrentReporter : null, context);
                    if (!currentStateSB.IsCached(context))
                    {
                        string currentState;
                        currentStateSB.GetStateAsString(out currentState, context);
                    }
                    else
                        currentStateSB.ToStream(context).Dispose();
                }
                else
                {
                    // As we are extracting and saving we move from 0-50% of overall progress to extract 50-100 for save
                    rsa = new PackageZip.ZipProgress(reportExtractProgress);
                    sa = new PackageZip.ZipProgress(reportSaveProgress);
                    // Existing zip: every entry except CurrentState.xml is copied unchanged into
                    // the new zip. The previous CurrentState.xml is extracted to a random temp
                    // folder and re-added under Backups/, named by the current tick count, so each
                    // save adds one backup of the prior state.
                    srcArchive = PackageZip.OpenRead(m_curFullPath);
                    stateTempDir = System.IO.Path.GetTempPath() + ((IApplicationComm)Parent).GetProductName() + "_" + Name + "_" + System.IO.Path.GetRandomFileName();
                    tempXmlFile = System.IO.Path.Combine(stateTempDir, "CurrentState.xml");
                    Directory.CreateDirectory(stateTempDir);
                    // Extract the current state
                    PackageZip.ExtractEntry(srcArchive, "CurrentState.xml", stateTempDir, rsa);
                    // Copy all archived items to the archive file
                    foreach (ZipArchiveEntry entry in srcArchive.Entries)
                        if (entry.FullName != "CurrentState.xml")
                            PackageZip.AddStream(archive, entry.FullName, entry.Open(), sa);
                    // Copy the conents of the current state file to the backups folder
                    if (System.IO.File.Exists(tempXmlFile))
                    {
                        // This stream stays open until the cleanup after finalizeSavedLibrary,
                        // which closes it before the temp file is deleted.
                        currentStateStream = new FileStream(tempXmlFile, FileMode.Open);
                        PackageZip.AddStream(archive, String.Format("Backups/{0}.xml", DateTime.Now.Ticks), currentStateStream, sa);
                    }
                }

                // archiveLib is always null here. A new instance of this same type is created from
                // FullType, flagged as an archive and added to the application so that items can
                // be moved into it.
                if (archiveLib == null)
                    archiveLib = (IApplicationLibraryComm)CommFactory.GetComm(FullType);

                archiveLib.IsArchive = true;
                context.CurrentApplication.Add(archiveLib);

                // Add all older items to the archive
                DateTime cutOffDate = DateTime.Now.Subtract(new TimeSpan(ArchiveInTicks));
                // Children older than the cutoff are removed from this library, added to
                // archiveLib and recorded in movedItems, so the catch block can move them back if
                // anything later throws.
                foreach (var item in this.GetCommChildren<IGuidComm>(false))
                {
                    if (item.ModificationDate < cutOffDate)
                    {
                        Remove(item);
                        archiveLib.Add(item);
                        movedItems.Add(item);
                    }
                }

                if (storageNB == null)
                    storageNB = new StateBuilder();

                // This state is taken after the move, so CurrentState.xml holds only the items
                // that were not archived.
                storageNB.InitiateStateAsStringInMemory(context);
                GetState(storageNB, StateTypes.Storage, report ? context.CurrentReporter : null, context);
                if (!storageNB.IsCached(context))
                {
                    // It is currently all string data, so is in string mode
                    string nowState;
                    storageNB.GetStateAsString(out nowState, context);
                    PackageZip.AddText(archive, "CurrentState.xml", nowState);
                    // A text entry reports no byte progress, so sa is called once with 1 of 1
                    // bytes to mark the entry complete.
                    if (sa != null)
                        sa(1, 1, 0, 0);
                }
                else
                    PackageZip.AddStream(archive, "CurrentState.xml", storageNB.ToStream(context), sa);

                // If we have any to archive, add the archived items
                if (archiveLib.Count > 0)
                {
                    // The moved items are written as one Archives/ entry named by the tick count.
                    // When no item was old enough, no archive entry is added.
                    if (archiveSB == null)
                        archiveSB = new StateBuilder();
                    archiveSB.InitiateStateAsStringInMemory(context);
                    archiveLib.GetState(archiveSB, StateTypes.Storage, report ? context.CurrentReporter : null, context);
                    string newFileName = string.Format("Archives/{0}.xml", DateTime.Now.Ticks);
                    if (!archiveSB.IsCached(context))
                    {
                        // It is currently all string data, so is in string mode
                        string archiveState;
                        archiveSB.GetStateAsString(out archiveState, context);
                        PackageZip.AddText(archive, newFileName, archiveState);
                        if (sa != null)
                            sa(1, 1, 0, 0);
                    }
                    else
                        PackageZip.AddStream(archive, newFileName, archiveSB.ToStream(context), sa);
                }
                // Set only when the build succeeds, so finalizeSavedLibrary replaces the real zip
                // only with a complete archive.
                m_curSaveFileName = tempSaveFile;
            }
            catch
            {
                // Return the moved items to this library and detach the archive library before the error propagates.
                if (archiveLib != null)
                {
                    // On failure, the moved items go back to this library and the archive library
                    // leaves the application before the exception is rethrown, so no item is lost
                    // from memory.
                    foreach (var item in movedItems)
                    {
                        archiveLib.Remove(item);
                        Add(item);
                    }
                    archiveLib.RemoveFromParent();
                }
                throw;
            }
            finally
            {
                // Dispose the source (don't need it any more)
                if (srcArchive != null)
                    srcArchive.Dispose();

                // Close the write file
                if (archive != null)
                    archive.Dispose();
            }
            // Runs after the finally block has disposed both archives, so the temp zip is complete
            // and no longer open when it is copied.
            finalizeSavedLibrary();
            // Cleanup failures are not rethrown. They become exception messages only when report
            // is set, and that path casts the application's Messages child.
            try
            {
                if (!System.IO.Directory.Exists(lcSpecificFolder))
                    System.IO.Directory.CreateDirectory(lcSpecificFolder);
                if (currentStateSB != null)
                    currentStateSB.Retire(false, context);
                // storageNB is always set by this point, unlike the other two builders.
                storageNB.Retire(false, context);
                if (archiveSB != null)
                    archiveSB.Retire(false, context);
                if (currentStateStream != null)
                {
                    currentStateStream.Close();
                    currentStateStream = null;
                }
                // Removes the extracted CurrentState.xml and its temp folder. On a first save both
                // paths are empty, so the checks skip them.
                if (System.IO.File.Exists(tempXmlFile))
                    System.IO.File.Delete(tempXmlFile);
                if (System.IO.Directory.Exists(stateTempDir))
                    System.IO.Directory.Delete(stateTempDir);
            }
            catch (Exception e)
            {
                if (report)
                {
                    ((MessageLibrary)context.CurrentApplication["Messages"]).AddException(e, e.Message, context);
                }
            }
            // Clear any archived items at this point
            archiveLib.RemoveFromParent();
        }

        /// <summary>
        /// Copies the temp zip over LibraryItems.zip, overwriting it, then deletes the temp file.
        /// When m_curSaveFileName is empty, neither check passes and nothing happens.
        /// </summary>
        private void finalizeSavedLibrary()
        {
            if (System.IO.File.Exists(m_curSaveFileName))
            {
                System.IO.File.Copy(m_curSaveFileName, m_curFullPath, true);
                m_curFullPath = string.Empty;
            }
            if (System.IO.File.Exists(m_curSaveFileName))
            {
                System.IO.File.Delete(m_curSaveFileName);
                m_curSaveFileName = string.Empty;
            }
        }

        /// <summary>
        /// Load the saved items from the library archive on disk
        /// </summary>
        [LaunchableMethod("ApplicationLibrary")]
        public virtual void LoadItems(ICommContext context)
        {
            // The progress base comes from CurrentContext rather than from the context argument.
            m_progressStartedAt = (long)CurrentContext.CurrentReporter.PercentValue;

            // Same path that SaveItems writes to. When no zip exists, the library is left
            // unchanged.
            string lcFullPath = System.IO.Path.Combine(
                System.IO.Path.Combine(
                    System.IO.Path.Combine(context.CurrentApplication.GetWorkingDirectory(context), "ApplicationLibraries"),
                    ((IApplicationComm)Parent).GetProductName() + "_" + Name), "LibraryItems.zip");
            if (System.IO.File.Exists(lcFullPath))
            {
                int collSize = CollectionSize;
                int maximum = MaximumItems;
                long archiveTicks = ArchiveInTicks;
                using (ZipArchive archive = PackageZip.OpenRead(lcFullPath))
                {
                    // Only CurrentState.xml is read: it is extracted to a random temp folder,
                    // loaded into State as UTF-8 text, then deleted. The Archives and Backups
                    // entries remain only in the zip.
                    string workingState = System.IO.Path.GetTempPath() + ((IApplicationComm)Parent).GetProductName() + "_" + Name + "_" + System.IO.Path.GetRandomFileName();
                    string workingFileName = System.IO.Path.Combine(workingState, "CurrentState.xml");
                    Directory.CreateDirectory(workingState);
                    PackageZip.ExtractEntry(archive, "CurrentState.xml", workingState, new PackageZip.ZipProgress(reportExtractProgress));
                    State = System.IO.File.ReadAllText(workingFileName, System.Text.Encoding.UTF8);
                    System.IO.File.Delete(workingFileName);
                    System.IO.Directory.Delete(workingState);
                }
                // Restore the previously saved values as the load overwrites these
                CollectionSize = collSize;
                MaximumItems = maximum;
                ArchiveInTicks = archiveTicks;
            }
        }

        public virtual void CloseDown(ICommContext context)
        {
            // Saves without progress and without reporting cleanup errors.
            SaveItems(false, context);
        }

        public virtual bool HasItem(string guid)
        {
            // Linear scan using case-sensitive string equality on GUID.
            foreach (IGuidComm lcIt in this.GetCommChildren<IGuidComm>(false))
                if (lcIt.GUID == guid)
                    return true;
            return false;
        }

        public virtual T FindItem(string guid)
        {
            // Returns the first child that has the GUID and is also a T, or default(T), which is
            // null for reference types, when none matches.
            foreach (IGuidComm lcIt in this.GetCommChildren<IGuidComm>(false))
                if (lcIt.GUID == guid && lcIt is T)
                    return ((T)(object)lcIt);
            return (default(T));
        }

        public virtual List<T> GetCurrentItems()
        {
            List<T> lcAns = new List<T>();
            // Returns up to MaximumItems children from the end, last child first. With Count 1200
            // and MaximumItems 1000, the start is 200 and indices 1199 down to 200 are returned.
            // With Count 5, all five come back, from index 4 to 0. A child that is not a T makes
            // the cast throw.
            for (int lcStart = Math.Max(Count - MaximumItems, 0), lcIndx = Count - 1; lcIndx >= lcStart; lcIndx--)
                lcAns.Add((T)this[lcIndx]);
            return (lcAns);
        }

        #endregion

        #region extract and store progress

        /// <summary>
        /// Both callbacks ignore the entry counts and forward only the current entry's bytes, with
        /// m_progressStartedAt as base, to UpdateProgress through CurrentContext's reporter.
        /// </summary>
        private void reportExtractProgress(long entryBytesDone, long entryBytesTotal, int entriesDoneBefore, int totalEntries)
        {
            IReporter reporter = this.CurrentContext.CurrentReporter;
            UpdateProgress(reporter, m_progressStartedAt, entryBytesDone, entryBytesTotal, this.CurrentContext);
        }

        private void reportSaveProgress(long entryBytesDone, long entryBytesTotal, int entriesDoneBefore, int totalEntries)
        {
            IReporter reporter = this.CurrentContext.CurrentReporter;
            UpdateProgress(reporter, m_progressStartedAt, entryBytesDone, entryBytesTotal, this.CurrentContext);
        }

        #endregion
    }
    //;// Ending class ApplicationLibraryComm
}
