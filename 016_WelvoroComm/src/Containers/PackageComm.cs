using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.IO.Compression;
using System.Linq;

using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Containers
{
    /// <summary>
    /// Provides the ability to save a data file in a standard format along with submodels and other pieces that are necessary
    /// within the same save file.
    /// </summary>
    public class PackageComm : DocumentComm, IPackageComm
    {
        /// <summary>
        /// Holds the indicator of whether or not the file can be modified.
        /// </summary>
        private bool m_canModify = true;

        /// <summary>
        /// Holds the connection to the remoting interface on the server side.
        /// </summary>
        private IRemoteConnect m_remoteConnector;

        /// <summary>
        /// Holds the single corral library on the property page.
        /// </summary>
        private LibraryComm m_library;

        /// <summary>
        /// Holds the indicator as to which reference directory to use.
        /// </summary>
        protected bool m_keepReferencesCurrent = true;

        /// <summary>
        /// Holds the last known location of file to allow Save to work.
        /// </summary>
        private string m_lastKnownFileLocation;

        /// <summary>
        /// Used to hold the directory the user told us to save to rather than the extracted location.
        /// </summary>
        private string m_lastKnownUserSetFileLocation;

        /// <summary>
        /// Holds the file name without an extension.
        /// </summary>
        private string m_lastKnownShortFileName;

        /// <summary>
        /// Holds the directory where we are extracting the data.
        /// </summary>
        private string m_packagePath;

        /// <summary>
        /// Holds the file location the package was loaded from.
        /// </summary>
        private string m_fileLoadedFrom;

        /// <summary>
        /// Holds the URL prefix to load the package from.
        /// </summary>
        private string m_url;

        /// <summary>
        /// Holds the flag on whether or not the model is modified.
        /// </summary>
        private bool m_isModified;

        /// <summary>
        /// Holds the flag on whether or not this is opening a new package.
        /// </summary>
        private bool m_saveNew;

        /// <summary>
        /// Holds the progress value at which the current load or save started.
        /// </summary>
        protected long m_progressStartedAt;

        /// <summary>
        /// Holds the flag on whether the updates are needed or not.
        /// </summary>
        /// <remarks>
        /// We don't want to trigger actions and updates when we are not ready.
        /// </remarks>
        protected bool m_ignoreUpdates;

        /// <summary>
        /// Holds the backup name used for this session.
        /// </summary>
        private string m_backupName;

        private string m_lastBackup = "";

        /// <summary>
        /// Holds the information on whether the postprocessing modifies the file.
        /// </summary>
        private bool m_postModified;

        /// <summary>
        /// Holds the flag on whether the model has been changed from the last save.
        /// </summary>
        private bool m_modelDocModified;

        /// <summary>
        /// Holds the information on whether the energy modifies the file.
        /// </summary>
        private bool m_energyModified;

        /// <summary>
        /// Holds the backup flag for whether the data is modified in a way we should backup.
        /// </summary>
        private bool backupFlag = false;

        /// <summary>
        /// Holds the backup flag for whether the data is modified and in a way we should backup.
        /// </summary>
        private bool backupPostFlag = false;

        /// <summary>
        /// Holds the backup flag for whether the model is modified and in a way we should backup.
        /// </summary>
        private bool backupModelFlag = false;

        /// <summary>
        /// Holds the backup flag for whether the energy is modified and in a way we should backup.
        /// </summary>
        private bool backupEnergyFlag = false;

        /// <summary>
        /// Holds the collection of signatories associated with this analysis.
        /// </summary>
        [Browsable(false)]
        public IDataSignatoryContainer Signatories
        {
            get { return (IDataSignatoryContainer)this["Signatories"]; }
            set { this["Signatories"] = value; }
        }

        /// <summary>
        /// Holds the resource request for the computation provider.
        /// </summary>
        [Browsable(false)]
        public IRequestComm Request
        {
            get
            {
                // Request, Result and References create an empty child on first read, so reading
                // them never returns null for a missing entry.
                if (!Contains("Request")) Add("Request", new RequestComm());

                return (IRequestComm)this["Request"];
            }
            set { this["Request"] = value; }
        }

        /// <summary>
        /// Holds the resource provided for the analysis. Includes log files.
        /// </summary>
        [Browsable(false)]
        public IResultComm Result
        {
            get
            {
                if (!Contains("Result")) Add("Result", new ResultComm());

                return (IResultComm)this["Result"];
            }
            set { this["Result"] = value; }
        }

        /// <summary>
        /// Holds the references that this container has (for keeping them updated).
        /// </summary>
        [Browsable(false)]
        public IContainerOfDocuments References
        {
            get
            {
                if (!Contains("References"))
                    Add("References", new SimpleContainerOfDocuments());

                return (IContainerOfDocuments)this["References"];
            }
            set { this["References"] = value; }
        }

        /// <summary>
        /// Holds the interface to the methods that access the remote server.
        /// </summary>
        [Browsable(false)]
        public IRemoteConnect Connector
        {
            get { return m_remoteConnector; }
            set { m_remoteConnector = value; }
        }

        /// <summary>
        /// The XML file name used to load the file.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("Package")]
        [Description(".")]
        public string URL
        {
            get { return m_url; }
            set { m_url = value; }
        }

        /// <summary>
        /// The file where the package.xml resides in the directory specified by DataPath.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("Package")]
        [Description(".")]
        public string PackagePath
        {
            get { return m_packagePath; }
            set { m_packagePath = value; }
        }

        /// <summary>
        /// The directory where the file was loaded from.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("Package")]
        [Description(".")]
        public string FileLoadedFrom
        {
            get { return m_fileLoadedFrom; }
            set { m_fileLoadedFrom = value; }
        }

        /// <summary>
        /// The directory where this package is saved (current from last save or open).
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("Package")]
        [Description(".")]
        public string LastKnownFileLocation
        {
            get { return m_lastKnownFileLocation; }
            set { m_lastKnownFileLocation = value; }
        }

        /// <summary>
        /// This is the file name and path that the user told a save as with. 
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("Package")]
        [Description(".")]
        public string LastKnownUserSetFileLocation
        {
            get { return m_lastKnownUserSetFileLocation; }
            set { m_lastKnownUserSetFileLocation = value; }
        }

        /// <summary>
        /// This is the file name (no extension) that we use for backup files.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("Package")]
        [Description(".")]
        public string LastKnownShortFileName
        {
            get { return m_lastKnownShortFileName; }
            set { m_lastKnownShortFileName = value; }
        }

        /// <summary>
        /// This is the file name we use for backup and the one we end up backing up after an autosave.
        /// </summary>
        [StateProperty(FieldTypes.String50)]
        [Category("Package")]
        [Description(".")]
        public string BackupName
        {
            get { return m_backupName; }
            set { m_backupName = value; }
        }

        /// <summary>
        /// What to key off for the table that corrals these in the library.
        /// </summary>
        [Category("Package")]
        [Description(".")]
        public override string TableName
        {
            get { return m_tableName; }
            set { m_tableName = value; }
        }

        /// <summary>
        /// Indicates whether the model is modified and not saved. The local nature allows some submodels to indicate being
        /// modified.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("Package")]
        [Description(".")]
        public virtual bool IsModified
        {
            get { return m_isModified; }
            set
            {
                // The change event fires only on a real change while updates are not ignored, and
                // it passes the old and new values.
                if (!m_ignoreUpdates && (m_isModified != value))
                {
                    m_isModified = value;
                    invokePropertyChange("IsModified", !m_isModified, m_isModified);
                }

                // Any true assignment arms the backup, even while updates are ignored or the value
                // is unchanged.
                if (value) this.backupFlag = true;
            }
        }

        /// <summary>
        /// Indicates whether the postprocessing data has been modified.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("Package")]
        [Description(".")]
        public virtual bool IsPostModified
        {
            get { return m_postModified; }
            set
            {
                if (!m_ignoreUpdates && m_postModified != value)
                {
                    m_postModified = value;
                    // All four modified properties raise their event under the same name,
                    // "IsModified".
                    invokePropertyChange("IsModified", !m_postModified, m_postModified);
                }

                if (value) this.backupPostFlag = true;
            }
        }

        /// <summary>
        /// Indicates whether the model document has been modified.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("Package")]
        [Description(".")]
        public virtual bool IsModelModified
        {
            get { return m_modelDocModified; }
            set
            {
                if (!m_ignoreUpdates && m_modelDocModified != value)
                {
                    m_modelDocModified = value;
                    invokePropertyChange("IsModified", !m_modelDocModified, m_modelDocModified);
                }

                if (value) this.backupModelFlag = true;
            }
        }

        /// <summary>
        /// Indicates whether the energy has been modified.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("Package")]
        [Description(".")]
        public virtual bool IsEnergyModified
        {
            get { return m_energyModified; }
            set
            {
                if (!m_ignoreUpdates && m_energyModified != value)
                {
                    m_energyModified = value;
                    invokePropertyChange("IsModified", !m_energyModified, m_energyModified);
                }

                if (value) this.backupEnergyFlag = true;
            }
        }

        /// <summary>
        /// Indicates whether the model has modified the references and they should be updated when not loaded or sent.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("Package")]
        [Description(".")]
        public virtual bool KeepReferencesCurrent
        {
            get { return m_keepReferencesCurrent; }
            set
            {
                m_keepReferencesCurrent = value;
            }
        }

        /// <summary>
        /// Indicates whether the package can be modified.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("Package")]
        [Description(".")]
        public virtual bool CanModify
        {
            get { return m_canModify; }
            set
            {
                m_canModify = value;
            }
        }

        /// <summary>
        /// Indicates whether this is a new model.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("Package")]
        [Description(".")]
        public virtual bool SaveNew
        {
            get { return m_saveNew; }
            set { m_saveNew = value; }
        }

        /// <summary>
        /// Creates a new instance of this class.
        /// </summary>
        public PackageComm()
        {
            m_packagePath = string.Empty;

            Add("Signatories", new DataSignatoryContainer());
        }

        /// <summary>
        /// Marks the package as modified.
        /// </summary>
        [LaunchableMethod("Package")]
        public virtual void Touch(
          ICommContext context)
        {
            // IsModified is forced on even while updates are ignored, and the prior ignore state
            // is put back afterwards.
            bool saveIgnore = m_ignoreUpdates;
            m_ignoreUpdates = false;
            IsModified = true;
            m_ignoreUpdates = saveIgnore;
        }

        /// <summary>
        /// Provides the access to the context from this object for passing to children.
        /// </summary>
        protected override void addContextInfo(ICommContext context)
        {
            base.addContextInfo(context);
            context.AddObjectItem("CurrentPackage", this);
        }

        /// <summary>
        /// Adds the specified item to the list.
        /// </summary>
        public override void Add(
          ICommBase itemComm)
        {
            base.Add(itemComm);

            // The first root document added becomes the context's current root document, and later
            // ones leave it unchanged.
            if ((CurrentContext.CurrentRootDocument == null) && (itemComm is IRootDocumentComm))
            {
                CurrentContext.CurrentRootDocument = (IRootDocumentComm)itemComm;
            }
        }

        /// <summary>
        /// Adds a document to the package.
        /// </summary>
        /// <param name="doc"></param>
        [LaunchableMethod("Package")]
        public virtual void AddDocument(IDocumentComm doc)
        {
            this.Add(doc);
        }

        /// <summary>
        /// Sets the current package to be this one.
        /// </summary>
        [LaunchableMethod("Package")]
        public virtual void SetAsActivePackage(
          ICommContext context)
        {
            context.CurrentApplication.SetActivePackage(this, context);
        }

        /// <summary>
        /// Provides access to the document with the specified name.
        /// </summary>
        /// <param name="name">The name of the data to associate with the get.</param>
        /// <returns>The object of interest.</returns>
        [LaunchableMethod("Container")]
        public virtual IDocumentComm GetDocument(string name)
        {
            foreach (IDocumentComm doc in this.GetCommChildren<IDocumentComm>(false))
            {
                if (doc.Name == name) return doc;
            }

            return null;
        }

        /// <summary>
        /// Updates the display name.
        /// </summary>
        [LaunchableMethod("Package")]
        public override void UpdateDisplayName(
          ICommContext context)
        {
            // Every display atom that is empty is filled with the package name before the base
            // update.
            List<string> list = StringUtilities.SplitByComma(this.DisplayNameData);

            foreach (string atomName in list)
            {
                if (string.IsNullOrEmpty((string)this.GetPropertyOrAtomValue(atomName, true)))
                {
                    this.SetPropertyOrAtomValue(atomName, this.Name);
                }
            }

            base.UpdateDisplayName(context);
        }

        /// <summary>
        /// Brings in a perpetual package using XML and the input zipfile.
        /// </summary>
        [LaunchableMethod("Package")]
        public virtual bool GetPackage(
          string filename,
          ICommContext context)
        {
            return this.GetPackage(filename, false, context);
        }

        [LaunchableMethod("Package")]
        public virtual string GetDirectory(bool create, ICommContext context)
        {
            string dir = "";

            // The non-short-circuit | evaluates both sides. Creating, or having no known location,
            // uses the session folder plus the safe package name; otherwise the folder of the last
            // saved file is used.
            if (string.IsNullOrEmpty(this.m_lastKnownFileLocation) | create)
                dir = System.IO.Path.Combine(context.CurrentApplication.GetSessionDirectory(context),
                StringUtilities.RemoveNonSafeFilenameChars(this.Name));
            else
                dir = System.IO.Path.GetDirectoryName(this.m_lastKnownFileLocation);

            if (!string.IsNullOrEmpty(dir) && create)
                if (!Directory.Exists(dir))
                {
                    Directory.CreateDirectory(dir).Attributes = System.IO.FileAttributes.Normal;
                }

            return dir;
        }

        [LaunchableMethod("Package")]
        public string GetBackupPath(ICommContext context)
        {
            return m_lastBackup;
        }

        [LaunchableMethod("Package")]
        public virtual string GetFilename(bool includeExtension, ICommContext context)
        {
            // Once a short name is known, the name comes from the package Name rather than from
            // the stored short name.
            if (!string.IsNullOrEmpty(this.m_lastKnownShortFileName))
            {
                string shortName = StringUtilities.RemoveNonSafeFilenameChars(Name);
                if (includeExtension)
                    return shortName + "." + GetExtension(context);
                return shortName;
            }

            // Without a short name the extension is added to the full last known location.
            if (includeExtension)
                return m_lastKnownFileLocation + "." + GetExtension(context);
            return m_lastKnownFileLocation;
        }

        [LaunchableMethod("Package")]
        public virtual string GetExtension(ICommContext context)
        {
            return "zip";
        }

        /// <summary>
        /// Brings in a perpetual package using XML and the input zipfile.
        /// </summary>
        [LaunchableMethod("Package")]
        public virtual bool GetPackage(
          string filename,
          bool isRestore,
          ICommContext context)
        {
            // The ignore flag is saved here and restored in the finally block; the loaded state
            // then clears every modified flag.
            bool savedIgnoreUpdates = m_ignoreUpdates;
            // The trimmed path is opened and remembered as given.
            string safeFilename = filename.Trim();
            m_progressStartedAt = (long)context.CurrentReporter.PercentValue;

            LastKnownShortFileName = System.IO.Path.GetFileNameWithoutExtension(System.IO.Path.GetFileName(safeFilename));
            LastKnownFileLocation = safeFilename;
            Name = LastKnownShortFileName;
            UpdateDisplayName(context);

            try
            {
                // Each package extracts into its own folder named by its GUID under the
                // application temporary directory.
                string temporaryDirectory = System.IO.Path.Combine(context.CurrentApplication.GetTemporaryDirectory(context), GUID);
                ZipArchive zip;
                using (zip = PackageZip.OpenRead(safeFilename))
                {
                    Directory.CreateDirectory(temporaryDirectory);
                    // Extraction progress is scaled against the reporter value recorded when the
                    // load started.
                    PackageZip.ExtractAll(zip, temporaryDirectory, reportExtractProgress);
                }

                string packageXMLFile = System.IO.Path.Combine(temporaryDirectory, "Package.xml");

                // Without Package.xml an error is logged and no state is loaded, yet the method
                // still returns true and runs PostOpen.
                if (File.Exists(packageXMLFile))
                {
                    StateBuilder stateBuilder = new StateBuilder();
                    stateBuilder.InitiateStateAsSAX(packageXMLFile, context);
                    setState(stateBuilder, null, context);
                    stateBuilder.Retire(context);

                    m_packagePath = packageXMLFile;
                    FileLoadedFrom = safeFilename;
                    context.CurrentPackage = this;
                    // Attached files can only be placed after setState has rebuilt the tree that
                    // says where they belong.
                    traverseAndSetFiles(temporaryDirectory, this, this, context);
                }
                else context.CurrentApplication.GetMessageLibrary().AddError("Cannot Find Package",
                  "This path does not exist.\n" + packageXMLFile, context);
            }
            catch (Exception ex)
            {
                // Exceptions are logged, with the file, not thrown, so callers always receive true.
                context.CurrentApplication.GetMessageLibrary().AddException(ex, safeFilename, context);
            }
            finally
            {
                m_ignoreUpdates = savedIgnoreUpdates;
                IsModified = false;
                IsPostModified = false;
                IsModelModified = false;
            }

            // A fallback for when loaded state left the short name empty: it is restored from the
            // file name and the display name is updated again.
            if (string.IsNullOrEmpty(this.LastKnownShortFileName))
            {
                LastKnownShortFileName = System.IO.Path.GetFileNameWithoutExtension(safeFilename);
                IsModified = false;
                IsPostModified = false;
                IsModelModified = false;
                UpdateDisplayName(context);
            }

            // Root documents get PostOpen only after all state and files are in place.
            foreach (IRootDocumentComm doc in this.GetCommChildren<IRootDocumentComm>(false))
                doc.PostOpen(context);

            return true;
        }

        /// <summary>
        /// Reports the progress of the open package call.
        /// </summary>
        private void reportExtractProgress(
          long entryBytesDone,
          long entryBytesTotal,
          int entriesDoneBefore,
          int totalEntries)
        {
            // Each entry is worth 1000 progress units. For example, with 4 entries and 2 finished,
            // entries done before is 2000 and the total is 4000.
            long progressTotal = totalEntries * 1000L;
            long progressDoneBefore = entriesDoneBefore * 1000L;
            // Empty entries or an empty archive are skipped to avoid a division by zero.
            if ((entryBytesTotal != 0L) && (progressTotal != 0L))
            {
                long progressValue = (long)NumericUtilities.Interpolate((double)entryBytesDone / entryBytesTotal, 0.0, (double)entryBytesTotal, (double)progressDoneBefore, (double)progressTotal);
                IReporter reporter = CurrentContext.CurrentReporter;
                UpdateProgress(reporter, m_progressStartedAt, progressValue, progressTotal, CurrentContext);
            }
        }

        /// <summary>
        /// If this document has been flagged for backup, it will back up using the application settings.
        /// </summary>
        public virtual void PerformBackup(ICommContext context)
        {
            // Nothing happens unless IsModified was set true since the last successful backup.
            if (!backupFlag) return;

            string directory = context.CurrentApplication.GetSessionDirectory(context);

            int minutesBetweenBackups = ((IPreferencesComm)((IContainerComm)context.CurrentApplication)["Preferences"])
              .GetPreferenceAsInt("Advanced/Session", "Minutes To Backup Project", context);

            string filenameAndPath = string.Empty;
            string filename;

            // The current backup file is reused until it is older than the preference minutes or
            // has disappeared. Clearing the name then starts a new timestamped file.
            if (!string.IsNullOrEmpty(m_backupName))
            {
                filename = m_backupName;
                filenameAndPath = System.IO.Path.Combine(directory, "Backups", filename);

                if (File.Exists(filenameAndPath))
                {
                    if (new FileInfo(filenameAndPath).CreationTime <
                      DateTime.Now.Subtract(new TimeSpan(0, 0, minutesBetweenBackups, 0)))
                        m_backupName = string.Empty;
                }
                else m_backupName = string.Empty;
            }

            // A live backup still inside its interval means no new backup is made.
            if (!string.IsNullOrEmpty(m_backupName)) return;

            // The date separators, colons and spaces of the local time string become underscores,
            // giving for example "Model_1_2_2020_3_04_05_PM.zip".
            filename = context.CurrentPackage.LastKnownShortFileName +
              "_" + DateTime.Now.ToString().Replace("/", "_").Replace(":", "_").Replace(" ", "_") + "." +
              GetExtension(context);

            if (!Directory.Exists(System.IO.Path.Combine(directory, "Backups")))
                Directory.CreateDirectory(System.IO.Path.Combine(directory, "Backups"));

            filenameAndPath = System.IO.Path.Combine(directory, "Backups", filename);
            m_backupName = filename;

            // The backup is written as an autosave, so the package location, name and modified
            // flags stay untouched.
            bool ok = CreatePackage(filenameAndPath, true, context);
            // The last backup path is recorded even when writing failed.
            m_lastBackup = filenameAndPath;
            if (ok && File.Exists(filenameAndPath))
            {
                FileInfo f = new FileInfo(filenameAndPath);

                m_backupName = f.Name;

                // dirinfo.ini in the session folder lists every backup name once, along with its
                // full path, time and modified state.
                string propFile = System.IO.Path.Combine(directory, "dirinfo.ini");
                IniFile a = new IniFile(propFile);
                a.Load();

                if (!a.ContainsKey("Backups"))
                    a.Add("Backups");

                string backupFiles = string.Empty;

                if (!a["Backups"].ContainsKey("Filenames"))
                    backupFiles = m_backupName;
                else
                {
                    List<string> backups = StringUtilities.SplitByComma(a["Backups"]["Filenames"]);
                    if (!backups.Contains(m_backupName))
                        backups.Add(m_backupName);
                    backupFiles = StringUtilities.JoinByComma(backups);
                }

                a["Backups"]["Filenames"] = backupFiles;
                a["Backups"][m_backupName + "_Full Path"] = filenameAndPath;
                a["Backups"][m_backupName + "_Date"] = DateTime.Now.ToString();
                a["Backups"][m_backupName + "_Modified"] = m_isModified ? "True" : "False";

                a.Save();
                // The index file is hidden after each save.
                File.SetAttributes(propFile, FileAttributes.Hidden);

                // The flag is cleared only after the index is written, so a failed backup is
                // retried on the next call.
                backupFlag = false;
            }
        }

        /// <summary>
        /// Refreshes the references by getting the same UniqueId's but with updates if available.
        /// </summary>
        public virtual void RefreshReferences(
          ICommContext context)
        {
            // One map is keyed by reference id and holds the newest document found; the other is
            // keyed by GUID and holds documents that point at a reference.
            Dictionary<string, IDocumentComm> locator = new Dictionary<string, IDocumentComm>();
            Dictionary<string, IDocumentComm> locatorIds = new Dictionary<string, IDocumentComm>();

            foreach (IDocumentComm sdoc in this.References)
            {
                if (sdoc.IsReference)
                {
                    string locateKey = string.Empty;

                    // A snapshot reference id, when present, takes the place of the live reference
                    // id as the key.
                    locateKey = string.IsNullOrEmpty(sdoc.SnapshotReferenceId) ? sdoc.ReferenceId : sdoc.SnapshotReferenceId;
                    if (locator.ContainsKey(locateKey))
                    {
                        // A document already keyed is replaced only when the GUID lookup finds one
                        // that compares as newer.
                        IDocumentComm doc = GuidComm.GetGuid<IDocumentComm>(locateKey, context);
                        if ((doc != null) &&
                          (doc.CompareWith(locator[locateKey], Welvoro.Comm.AtomLists.VersionComparison.All,
                          context.CurrentReporter, context) > 0))
                        {
                            locator[locateKey] = doc;
                            if (!string.IsNullOrEmpty(doc.ReferenceId))
                                locatorIds[doc.GUID] = doc;
                            continue;
                        }
                    }
                    else locator.Add(sdoc.GUID, sdoc);
                }

                if (!string.IsNullOrEmpty(sdoc.ReferenceId))
                    locatorIds[sdoc.GUID] = sdoc;
            }

            foreach (IDocumentComm cdoc in this.GetCommChildren<IDocumentComm>(true))
            {
                if (cdoc.IsReference)
                {
                    string locateKey = string.Empty;

                    locateKey = string.IsNullOrEmpty(cdoc.SnapshotReferenceId) ? cdoc.ReferenceId : cdoc.SnapshotReferenceId;
                    if (locator.ContainsKey(locateKey))
                    {
                        IDocumentComm doc = GuidComm.GetGuid<IDocumentComm>(locateKey, context);
                        if ((doc != null) &&
                          (doc.CompareWith(locator[locateKey], Welvoro.Comm.AtomLists.VersionComparison.All,
                          context.CurrentReporter, context) > 0))
                        {
                            locator[locateKey] = doc;
                            if (!string.IsNullOrEmpty(doc.ReferenceId))
                                locatorIds[doc.GUID] = doc;
                            continue;
                        }
                    }
                    else locator.Add(cdoc.GUID, cdoc);
                }

                // Unlike the first loop, Add throws here if a GUID is already present, for example
                // from a reference listed in References.
                if (!string.IsNullOrEmpty(cdoc.ReferenceId))
                    locatorIds.Add(cdoc.GUID, cdoc);
            }

            // A document counts as orphaned when its reference id has no entry in the locator.
            Dictionary<string, List<IDocumentComm>> orphans = new Dictionary<string, List<IDocumentComm>>();
            foreach (string locateMe in locatorIds.Keys)
            {
                IDocumentComm doc = locatorIds[locateMe];
                if (!string.IsNullOrEmpty(doc.ReferenceId))
                {
                    if (!locator.ContainsKey(doc.ReferenceId))
                    {
                        if (!orphans.ContainsKey(doc.ReferenceId))
                            orphans.Add(doc.ReferenceId, new List<IDocumentComm>());
                        orphans[doc.ReferenceId].Add(doc);
                    }
                }
            }
        }

        /// <summary>
        /// Saves a hidden backup of the package in the session backup directory.
        /// </summary>
        [LaunchableMethod("Package")]
        public virtual void RestoreBackup(string backup, ICommContext context)
        {
            string directory = context.CurrentApplication.GetSessionDirectory(context);

            // A random hidden file in Backups receives an autosave copy of the current package;
            // the backup argument is not used.
            string filename = System.IO.Path.GetRandomFileName();
            string filenameAndPath = System.IO.Path.Combine(directory, "Backups", filename);

            if (!Directory.Exists(System.IO.Path.Combine(directory, "Backups")))
                Directory.CreateDirectory(System.IO.Path.Combine(directory, "Backups"));

            bool ok = CreatePackage(filenameAndPath, true, context);
            if (ok && File.Exists(filenameAndPath))
            {
                FileInfo f = new FileInfo(filenameAndPath);
                f.Attributes = FileAttributes.Hidden;
            }
        }

        /// <summary>
        /// Saves the package to the specified file.
        /// </summary>
        public virtual bool CreatePackage(
          string filename,
          ICommContext context)
        {
            return CreatePackage(filename, false, context);
        }


        /// <summary>
        /// Saves the package to the specified file, optionally as an autosave.
        /// </summary>
        [LaunchableMethod("Package")]
        public virtual bool CreatePackage(
          string filename,
          bool isAutosave,
          ICommContext context)
        {
            bool saveIgnore = m_ignoreUpdates;
            // Updates are suppressed while state is gathered and zipped; the previous value is
            // restored if zipping throws, or in the finally block.
            m_ignoreUpdates = true;

            string safeFilename = filename.Trim();
            m_progressStartedAt = (long)context.CurrentReporter.PercentValue;

            // Only a real save moves the known location, name and display name to the new file and
            // clears the backup name. An autosave writes elsewhere without changing where the
            // package belongs.
            if (!isAutosave)
            {
                LastKnownFileLocation = safeFilename;
                FileLoadedFrom = safeFilename;
                LastKnownShortFileName = System.IO.Path.GetFileNameWithoutExtension(System.IO.Path.GetFileName(safeFilename));
                UpdateDisplayName(context);
                IsModified = false;
                IsPostModified = false;
                IsModelModified = false;
                m_backupName = string.Empty;
                Name = LastKnownShortFileName;
            }

            // GetTempFileName creates an empty file, and it is deleted so the zip can be created
            // fresh at that path.
            string tempFilename = System.IO.Path.GetTempFileName();
            File.Delete(tempFilename);

            // Autosaves report no progress, so a background backup does not move the progress bar.
            PackageZip.ZipProgress progress = isAutosave ? (PackageZip.ZipProgress)null : reportSaveProgress;

            bool success;
            try
            {
            using (ZipArchive zip = PackageZip.CreateNew(tempFilename))
            {
                // References are refreshed before the state is captured so the saved XML holds the
                // current versions.
                if (KeepReferencesCurrent) RefreshReferences(context);

                StateBuilder stateBuilder = new StateBuilder();
                stateBuilder.InitializeSAX(false, true, context);
                GetState(stateBuilder, StateTypes.Storage, isAutosave ? null : context.CurrentReporter, context);

                // Uncached state is written as text and retired here. Cached state is streamed
                // into the entry instead.
                if (!stateBuilder.IsCached(context))
                {
                    string packageXML;
                    stateBuilder.GetStateAsString(out packageXML, context);
                    PackageZip.AddText(zip, "Package.xml", packageXML);

                    // The call reports one of one bytes done for the single Package.xml entry.
                    if (progress != null)
                        progress(1, 1, 0, 0);

                    stateBuilder.Retire(context);
                }
                else PackageZip.AddStream(zip, "Package.xml", stateBuilder.ToStream(context), progress);

                context.CurrentPackage = this;

                // Files go in after Package.xml, under either their grouping segment or their
                // owning GUID, which is the same layout traverseAndSetFiles reads back.
                traverseAndZip(zip, this, this, context, progress);
            }
            }
            catch
            {
                m_ignoreUpdates = saveIgnore;
                throw;
            }

            string savingToken = safeFilename + ".saving";

            success = false;
            try
            {
                // The archive is copied next to the target as "<name>.saving" first, so the old
                // file is deleted only once a complete copy sits beside it. The move then swaps it
                // in under the final name.
                File.Copy(tempFilename, savingToken, true);
                File.Delete(safeFilename);
                File.Move(savingToken, safeFilename);
                success = true;

                File.Delete(tempFilename);
            }
            catch (Exception ex)
            {
                context.CurrentApplication.GetMessageLibrary().AddException(ex, context);
                // When the copy or move fails, the leftover ".saving" file is removed only if the
                // target still exists. A failure to delete it is swallowed so the first exception
                // stays the one reported.
                if (File.Exists(safeFilename))
                {
                    try
                    {
                        File.Delete(savingToken);
                    }
                    catch (Exception)
                    {
                    }
                }
            }
            finally
            {
                m_ignoreUpdates = saveIgnore;
                // Autosaves leave the modified flags and the reporter as they were, so a backup
                // never counts as a save.
                if (!isAutosave)
                {
                    // After a user save the package stays marked modified when the file could not
                    // be written, so unsaved work is still flagged.
                    IsModified = !success;
                    IsPostModified = false;
                    IsModelModified = false;
                    context.CurrentReporter.PercentValue = 0;
                }
            }

            return success;
        }

        /// <summary>
        /// Saves the data to a file.
        /// </summary>
        public override void Save(string filePath)
        {
            // A blank path throws before any save begins.
            if (string.IsNullOrWhiteSpace(filePath))
            {
                throw new ArgumentException("No file to save the package to.", "filePath");
            }

            CreatePackage(filePath, this.CurrentContext);
        }

        /// <summary>
        /// Sends the current package to the remote side for analysis and starts remote/local monitoring.
        /// </summary>
        [LaunchableMethod("Package")]
        public IPackageComm SendPackage(ICommContext context)
        {
            if (Connector == null) return null;

            // The temporary path is freed so the package can be saved there. This is a real save,
            // so it also moves the package's known location to this path.
            string filePath = System.IO.Path.GetTempFileName();
            File.Delete(filePath);

            // Nothing is sent when the save fails, and null is returned as it is when there is no
            // connector.
            if (!CreatePackage(filePath, context)) return null;

            return Connector.SendPackage(filePath, this);
        }

        /// <summary>
        /// Executes the validity check using the current context.
        /// </summary>
        [LaunchableMethod("Package")]
        public virtual void Execute(ICommContext context)
        {
            this.Request.Execute(context);
        }

        /// <summary>
        /// Sets the files of all contained file items from the extracted directory.
        /// </summary>
        private void traverseAndSetFiles(
          string rootDir,
          IGuidComm container,
          IContainerComm sub,
          ICommContext context)
        {
            // Files are restored in the folder layout traverseAndZip wrote: grouped files under
            // "segment\StorageName" or "segment\subSegment\StorageName", loose files under
            // "ownerGUID\StorageName".
            for (int lcv = 0; lcv < sub.Count; lcv++)
            {
                ICommBase next = sub[lcv];

                if (next is IFileGroupingComm)
                {
                    IFileGroupingComm fileGrouper = (IFileGroupingComm)next;
                    string segment = fileGrouper.GetSegment(context);
                    string newDir = fileGrouper.GetDirectory(context);
                    if (!Directory.Exists(newDir))
                    {
                        // Zero is passed as the attribute set, which leaves the new folder with no
                        // special attributes.
                        Directory.CreateDirectory(newDir).Attributes = 0;
                    }
                    foreach (FileComm file in fileGrouper.Atoms)
                    {
                        string filename = combineWithin(rootDir,
                          System.IO.Path.Combine(segment, file.StorageName));
                        string location = combineWithin(newDir, file.Value);
                        // Grouped files overwrite an existing copy at their destination.
                        File.Copy(filename, location, true);
                        file.SetFile(location, context);
                    }

                    // Only one nested level of groupings is handled here; deeper groupings are not
                    // walked.
                    foreach (IFileGroupingComm subGrouper in fileGrouper.GetCommChildContainers
                      <IFileGroupingComm>())
                    {
                        string subSegment = subGrouper.GetSegment(context);
                        string subDir = combineWithin(fileGrouper.GetDirectory(context), subSegment);
                        if (!Directory.Exists(subDir))
                        {
                            Directory.CreateDirectory(subDir).Attributes = 0;
                        }

                        foreach (FileComm file in subGrouper.Atoms)
                        {
                            string filename = combineWithin(rootDir,
                              System.IO.Path.Combine(System.IO.Path.Combine(segment, subSegment), file.StorageName));
                            string location = combineWithin(subDir, file.Value);
                            File.Copy(filename, location, true);
                            file.SetFile(location, context);
                        }
                    }
                }
                else if (next is IFileComm)
                {
                    IFileComm file = (IFileComm)next;

                    string filename = combineWithin(rootDir,
                        System.IO.Path.Combine(container.GUID, file.StorageName));
                    string dir = file.GetFileDirectory(context);
                    string location = combineWithin(dir, file.Value);
                    if (!Directory.Exists(dir))
                    {
                        Directory.CreateDirectory(dir).Attributes = 0;
                    }
                    // A loose file is copied without overwrite, so an existing file at the
                    // destination throws and stops the load.
                    File.Copy(filename, location);
                    file.SetFile(location, context);
                }
                else if (next is IGuidComm)
                {
                    // A GUID-bearing child becomes the owner for the loose files below it. A plain
                    // container passes the current owner through.
                    traverseAndSetFiles(rootDir, (IGuidComm)next, (IContainerComm)next, context);
                }
                else if (next is IContainerComm)
                {
                    traverseAndSetFiles(rootDir, container, (IContainerComm)next, context);
                }
            }
        }

        /// <summary>
        /// Combines the directory and relative name, requiring the result to lie within the directory.
        /// </summary>
        private static string combineWithin(string baseDir, string name)
        {
            // Rejects any name that resolves outside baseDir, e.g. "..\x" under "C:\a" gives
            // "C:\x", which fails the prefix test and throws InvalidDataException. A null or empty
            // baseDir is checked against the current directory.
            string combined = System.IO.Path.Combine(baseDir ?? string.Empty, name);
            string fullBase = System.IO.Path.GetFullPath(string.IsNullOrEmpty(baseDir) ? "." : baseDir);
            // The trailing separator keeps a sibling such as "C:\ab" from passing as inside "C:\a"
            // through a plain prefix match.
            if (!fullBase.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()))
                fullBase += System.IO.Path.DirectorySeparatorChar;
            string fullPath = System.IO.Path.GetFullPath(string.IsNullOrEmpty(combined) ? "." : combined);
            // The comparison ignores case, which matches Windows paths not differing by case
            // alone.
            if (!fullPath.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase))
                throw new InvalidDataException("Package entry lies outside its directory: " + name);
            return combined;
        }

        /// <summary>
        /// Zips up all contained files.
        /// </summary>
        private void traverseAndZip(
          ZipArchive zip,
          IGuidComm container,
          IContainerComm sub,
          ICommContext context,
          PackageZip.ZipProgress progress)
        {
            // Entry names are relative paths built from the grouping segment or the owning GUID,
            // so they must match what traverseAndSetFiles rebuilds on load.
            for (int lcv = 0; lcv < sub.Count; lcv++)
            {
                ICommBase next = sub[lcv];

                if (next is IFileGroupingComm)
                {
                    IFileGroupingComm fileGrouper = (IFileGroupingComm)next;
                    string segment = fileGrouper.GetSegment(context);
                    foreach (FileComm file in fileGrouper.Atoms)
                        PackageZip.AddStream(zip, System.IO.Path.Combine(segment, file.StorageName),
                            File.OpenRead(file.CurrentTempFile), progress);

                    foreach (IFileGroupingComm subGrouper in fileGrouper.GetCommChildContainers<IFileGroupingComm>())
                    {
                        string subSegment = subGrouper.GetSegment(context);
                        foreach (FileComm file in subGrouper.Atoms)
                            PackageZip.AddStream(zip, System.IO.Path.Combine(System.IO.Path.Combine(segment, subSegment), file.StorageName),
                                File.OpenRead(file.CurrentTempFile), progress);
                    }
                }
                else if (next is IFileComm)
                {
                    IFileComm file = (IFileComm)next;
                    // A loose file is filed under the GUID of the nearest GUID-bearing ancestor,
                    // starting with the package itself.
                    string gid = container.GUID;
                    PackageZip.AddStream(zip, System.IO.Path.Combine(gid, file.StorageName),
                        File.OpenRead(file.CurrentTempFile), progress);
                }
                else if (next is IGuidComm)
                {
                    traverseAndZip(zip, (IGuidComm)next, (IContainerComm)next, context, progress);
                }
                else if (next is IContainerComm)
                {
                    traverseAndZip(zip, container, (IContainerComm)next, context, progress);
                }
            }
        }

        /// <summary>
        /// Reports the progress of the save package call.
        /// </summary>
        private void reportSaveProgress(
          long entryBytesDone,
          long entryBytesTotal,
          int entriesDoneBefore,
          int totalEntries)
        {
            IReporter reporter = CurrentContext.CurrentReporter;
            UpdateProgress(reporter, m_progressStartedAt, entryBytesDone, entryBytesTotal, CurrentContext);
        }

        /// <summary>
        /// Determines whether or not the package can be removed from the system (checks to see if in current container).
        /// </summary>
        public virtual bool IsOkToRemove(bool notify, ICommContext context)
        {
            return context.CurrentMainApplication.IsOkToClosePackage(this, notify, context);
        }

        /// <summary>
        /// Closes out this item and resets the path cache.
        /// </summary>
        protected override void closeOut(ICommContext context)
        {
            base.closeOut(context);

            // The path cache is reset once this package is closed.
            PathComm.ResetPathCache();
        }
    }
}
