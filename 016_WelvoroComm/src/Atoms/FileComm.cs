using System;
using System.IO;
using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.AtomLists;

namespace Welvoro.Comm.Atoms {
	/// <summary>
	/// Holds a file reference: FullPath is the stored copy, Value is the file name, and a
	/// random-named temporary copy is kept for editing and restore.
	/// </summary>
	public class FileComm : StringComm, IFileComm {
		private bool m_isBinary = false;
		private string m_fullpath;
		private string m_filter;
		private string m_mimeType;
		private string m_tempFile;
		private string m_originalFile;
		private bool m_isOwner;
		private bool m_isVirtual = false;
		private string m_storageName;
		private bool m_enableMonitoring = true;

		private System.IO.FileSystemWatcher m_watcher;

		#region Methods and Functions
		public FileComm() {
			m_spec.AtomType = Welvoro.Comm.Specs.AtomSpecTypes.FileType;
		}

		public FileComm(string fullpath) {
			m_fullpath = fullpath;
			m_spec.AtomType = Welvoro.Comm.Specs.AtomSpecTypes.FileType;
		}

		[LaunchableMethod("FileComm")]
		public virtual string GetTemporaryFile(ICommContext context) {
			return m_tempFile;
		}

		[LaunchableMethod("FileComm")]
		public virtual string GetTemporaryDirectory(ICommContext context) {
			if (this.Parent is IFileGroupingComm) return ((IFileGroupingComm)this.Parent).GetTemporaryDirectory(context);
			return context.CurrentApplication.GetTemporaryDirectory(context);
		}

		[LaunchableMethod("FileComm")]
		public virtual string GetFileDirectory(ICommContext context) {
			return System.IO.Path.GetDirectoryName(this.FullPath);
		}

		[LaunchableMethod("FileComm")]
		public virtual void SetFile(string fullpath, ICommContext context) {
			setFile(fullpath, true, context);
		}

		[LaunchableMethod("FileComm")]
		public void InitializeWatcher(ICommContext context) {
			// The watcher is rooted at the directory that holds m_fullpath.
			m_watcher = new System.IO.FileSystemWatcher(System.IO.Path.GetDirectoryName(m_fullpath));

			// Only watch the stored file.
			m_watcher.Filter = this.Value;

			// Add event handlers.
			m_watcher.Renamed += new System.IO.RenamedEventHandler(m_watcher_Renamed);
			m_watcher.Deleted += new System.IO.FileSystemEventHandler(m_watcher_Deleted);
			
			// Begin watching.
			m_watcher.EnableRaisingEvents = true;
		}

        [LaunchableMethod("FileComm")]
		public void UninitializeWatcher(ICommContext context) {
			// Stop watching.
			if (m_watcher != null) {
				m_watcher.EnableRaisingEvents = false;
				m_watcher.Dispose();
				m_watcher = null;
			}
		}

		/// <summary>
		/// Events are stopped before base shutdown so no handler runs on a closing object, and the
		/// temporary copy is deleted last.
		/// </summary>
		protected override void closeOut(ICommContext context) {
			// Stop looking for updates.
			if (m_watcher != null) {
				m_watcher.EnableRaisingEvents = false;
			}
			
			// Shutdown the object
			base.closeOut (context);

			// Clean up
			removeTemp(context);
		}

		protected virtual void removeTemp(ICommContext context) {
			// The path is cleared only after a successful delete, so a missing file leaves
			// m_tempFile unchanged.
			if (System.IO.File.Exists(m_tempFile)) {
				System.IO.File.Delete(m_tempFile);
				m_tempFile = string.Empty;
				
			}
		}

		protected virtual void removeFile(ICommContext context) {
			if (System.IO.File.Exists(m_fullpath)) {
				System.IO.File.Delete(m_fullpath);
				m_fullpath = string.Empty;
				
			}
		}

		/// <summary>
		/// Opens the source with ReadWrite and Delete sharing so it can be copied while another
		/// process still holds it open.
		/// </summary>
		private static void copySharedFile(string source, string destination) {
			using (FileStream input = new FileStream(source, FileMode.Open, FileAccess.Read, FileShare.ReadWrite | FileShare.Delete))
			using (FileStream output = new FileStream(destination, FileMode.Create, FileAccess.Write, FileShare.None)) {
				input.CopyTo(output);
			}
		}

		private void m_watcher_Created(object sender, System.IO.FileSystemEventArgs e) {
		}

		private void m_watcher_Deleted(object sender, System.IO.FileSystemEventArgs e) {
		}

		private void m_watcher_Renamed(object sender, System.IO.RenamedEventArgs e) {
			Console.WriteLine("Change Type: {0}", e.ChangeType);
			Console.WriteLine("Full Path: {0}", e.FullPath);
			Console.WriteLine("Name: {0}", e.Name);
			Console.WriteLine("Old Full Path: {0}", e.OldFullPath);
			Console.WriteLine("Old Name: {0}", e.OldName);
	    }

		[LaunchableMethod("FileComm")]
		public virtual string GetFullPath(string fullpath, bool includeFilename, ICommContext context) {
			if (this.Parent is IFileGroupingComm) {
				IFileGroupingComm theparent = (IFileGroupingComm)Parent;
				if (includeFilename)
					return Path.Combine(theparent.GetDirectory(context), Path.GetFileName(fullpath));
				else
					return theparent.GetDirectory(context);
			}

            IPackageComm package = GetNextParentByType<IPackageComm>();

            if (includeFilename) {
                if(package != null)  return System.IO.Path.Combine(package.GetDirectory(false, context), System.IO.Path.GetFileName(fullpath));
                    else return fullpath;
			}
            else {
				// With a package, the file name is appended even though includeFilename is false,
				// so both branches return the same path.
				if (package != null) return System.IO.Path.Combine(package.GetDirectory(false, context), System.IO.Path.GetFileName(fullpath));
                else return System.IO.Path.GetDirectoryName(fullpath);
			}
		}
		
		[LaunchableMethod("FileComm")]
		public virtual string GetLocalPath(ICommContext context) {
			string result = string.Empty;
			if (this.Parent is IFileGroupingComm) {
				result = ((IFileGroupingComm)Parent).GetSegment(context);
			}

			return result;
		}
		
		/// <summary>
		/// When keepName is true and Value is already set, the existing name is kept and the stored
		/// copy is renamed to it below.
		/// </summary>
		protected virtual void setFile(string fullpath, bool keepName, ICommContext context) {
			try {
				// Store the original filename
				m_originalFile = fullpath;

				// Store the filename in the object as it's actually referenced
				string fullref = GetFullPath(fullpath, true, context);

				// Set the temporary filename
				string origname = System.IO.Path.GetFileName(fullpath);
				// This one file name is always placed in the application's report directory
				// instead of the package or group folder.
				if (origname == "data_center_report.html") {
					fullref = System.IO.Path.Combine(context.CurrentApplication.GetReportDirectory(context), System.IO.Path.GetFileName(fullpath));
				}
				if ((!string.IsNullOrEmpty(this.Value)) && (keepName == true)) {
					origname = this.Value;
				}
				else
					this.Value = origname;

				// Disable the watcher BEFORE we save the files, as it can effect 
				// some file settings (causing the save to break)
				if (m_watcher != null) m_watcher.EnableRaisingEvents = false;

				string tempfile;

				// Only an owner copies the file into its own folder; otherwise FullPath is used as
				// it stands and only the temporary copy is made.
				if (this.IsOwner) {
					// We need to store it off in the object
					string dirname = Path.GetDirectoryName(fullref);

					// We need to create the directory, if it doesn't exist
								
					if (!Directory.Exists(dirname)) {
						try {
						  DirectoryInfo info = Directory.CreateDirectory(dirname);
							
						  // Set the directory access permissions 
						  info.Attributes = System.IO.FileAttributes.Normal;
						}
						catch (Exception ex) {
						  context.CurrentApplication.GetMessageLibrary().AddException(ex, "Create Directory failed (0x01): " + dirname, context);
						}
					} 

					// If the filename is empty, then copy the object to that filename
					if (string.IsNullOrEmpty(this.FullPath)) {

						//
						// We need to copy the file to the new location
						//						
						try {
							File.Copy(fullpath, fullref, true);

							this.FullPath = fullref;
						}
						catch(Exception ex) {
							// A sharing violation is detected by message text, so this fallback
							// relies on the English system message.
							if(ex.Message.Contains("The process cannot access the file")) {
								this.FullPath = fullref;
								copySharedFile(fullpath, fullref);
							}
							else {
								context.CurrentApplication.GetMessageLibrary().AddException(ex, "File.Copy failed (0x02): " + fullpath + " to " + fullref, context);
							}
						}
					}

					else if (fullpath == fullref) {
						// Nothing to copy, since the file is
						// in the proper location
						this.FullPath = fullref;
					}

					else {
						// the files have different names, so store to it back

						// Overwrite any existing directories (remove first).
						if (Directory.Exists(fullref)) {
							// Directory.Delete without recursion fails on a non-empty folder,
							// which aborts the whole set.
							try {
								//
								// First remove the diretory if it already exists (an attempt failed once to delete
								// this showing up in the logs some time ago)
								//					
								Directory.Delete(fullref);
							}
							catch(Exception ex) {
								context.CurrentApplication.GetMessageLibrary().AddException(ex, "Directory.Delete failed (0x03): " + fullref, context);
								return;
							}
						}

						//
						// We need to copy the file to the new location
						//
						try {
							File.Copy(fullpath, fullref, true);
						}
						catch(Exception ex) {
							if(ex.Message.Contains("The process cannot access the file")) {
								this.FullPath = fullref;
								copySharedFile(fullpath, fullref);
							}
							else {
								// Any other copy failure returns before the temporary copy is made, leaving
								// the previous m_tempFile in place.
								context.CurrentApplication.GetMessageLibrary().AddException(ex, "File.Copy failed (0x04): " + fullpath + " to " + fullref, context);
								if (m_watcher != null) m_watcher.EnableRaisingEvents = true;
								return;
							}
						}
						
						this.FullPath = fullref;

					}

					// Now set the value of the filename itself, so it can properly be 
					FileInfo fileInfo = new FileInfo(this.FullPath);
					
					// Changed rom fullpath to value, since we store the original filename
					// in the field
					if (fileInfo.Name != this.Value) {
						// Example: stored as C:\pkg\a_1.txt with Value "a.txt", the file is moved
						// to C:\pkg\a.txt.
						string fullname = Path.Combine(fileInfo.DirectoryName, origname);
						if (Directory.Exists(fullname)) {
							try {
								Directory.Delete(fullname);
							}
							catch(Exception ex) {
								context.CurrentApplication.GetMessageLibrary().AddException(ex, "Directory.Delete failed (0x05): " + fullname, context);
							}
						}
						
						//
						//We need to move the file to the new location
						//
						try {
							File.Move(fileInfo.FullName, fullname);
							this.FullPath = fullname;
						}
						catch(Exception ex) {
							context.CurrentApplication.GetMessageLibrary().AddException(ex, "File.Move failed (0x06): " + fileInfo.FullName + " to " + fullname, context);
						}
						
					}

					// Set the file so its editable
					// Shouldn't buld out here so appropriate exception
					// needs to be added
					try {
						File.SetAttributes(this.FullPath, System.IO.FileAttributes.Normal);
					}
					catch(Exception ex) {
						context.CurrentApplication.GetMessageLibrary().AddException(ex, "File.SetAttributes failed (0x07): " + this.FullPath, context);
					}
				}

				// Copy to the temporary directory for use (the temporary directory is
				// carried all the way up the hierarchy (if not reset)
				tempfile = GetTemporaryDirectory(context) + origname + "_" + Path.GetRandomFileName();

				// Copy to the temporary location
				try {
					File.Copy(this.FullPath, tempfile, true);
				}
				catch(Exception ex) {
					context.CurrentApplication.GetMessageLibrary().AddException(ex, "File.Copy failed (0x08): " + fullpath + " to " + tempfile, context);
					if (m_watcher != null) m_watcher.EnableRaisingEvents = true;
					return;
				}
						
				// Now set the file so its editable
				try {
					File.SetAttributes(tempfile, default(System.IO.FileAttributes));
				}
				catch(Exception ex) {
					context.CurrentApplication.GetMessageLibrary().AddException(ex, "File.SetAttributes failed (0x09: " + tempfile, context);
				}
				// The old temporary copy is removed only after the new one exists, so one copy
				// stays on disk throughout.
				RemoveTemp(context);
				m_tempFile = tempfile;

				if (m_watcher != null) m_watcher.EnableRaisingEvents = true;
			}
			catch (Exception ex) {
				context.CurrentApplication.GetMessageLibrary().AddException(ex, "SetFile failed: " + fullpath, context);
				if (m_watcher != null) m_watcher.EnableRaisingEvents = true;
			}

		}

		[LaunchableMethod("FileComm")]
		public virtual void GetFile(string dir, ICommContext context) {
			// Retrieve the file to the indicated directory
			if (System.IO.Directory.Exists(dir)) {
				if (System.IO.File.Exists(this.FullPath)) {
					// File.Copy without overwrite throws if the target name already exists in dir.
					System.IO.File.Copy(this.FullPath, System.IO.Path.Combine(dir, this.Value));
				}
			}
		}
		
		public override void NotifyContainerChange(string change, object info) {
			if (change == "Scratch Changed") {
				// This is handled by the file directory
			}
		}

		/// <summary>
		/// The object is added to the parent before SetFile runs, so GetFullPath sees the group or
		/// package at that point.
		/// </summary>
		public static IFileComm CreateAndInitialize(string filename, bool isOwner, IContainerComm parent, ICommContext context) {
			FileComm comm = new FileComm();
			comm.IsOwner = isOwner;

			parent.Add(comm);
			comm.SetFile(filename, context);

			return comm;
		}

		/// <summary>
		/// The group is added to the parent first, and the file is added to the group before
		/// SetFile.
		/// </summary>
		public static IFileGroupingComm CreateAndInitializeFileWithGroup(string filename, bool isOwner, IContainerComm parent, string groupName, FileDirectoryAreas area, ICommContext context) {
			IFileGroupingComm group = new FileGroupingComm();
			group.TargetDirectory = area;
			group.Name = groupName;

			parent.Add(group);

			CreateAndInitialize(filename, isOwner, group, context);

			return group;
		}
		
		[LaunchableMethod("FileComm")]
		public virtual void CopyFile(string toDirectory, ICommContext context) {
			if (!System.IO.Directory.Exists(toDirectory)) {
				System.IO.DirectoryInfo dirinfo = System.IO.Directory.CreateDirectory(toDirectory);
				
				// Set the directory access permissions 
				dirinfo.Attributes = System.IO.FileAttributes.Normal;

			}
			
			string fullpath = Path.Combine(toDirectory, this.Value);
			
			// Copies the temporary copy rather than the stored file, so unsaved edits are
			// exported; throws if the target exists.
			File.Copy(m_tempFile, fullpath);
			File.SetAttributes(fullpath, System.IO.FileAttributes.Normal);
		}

		[LaunchableMethod("FileComm")]
		public virtual void RestoreFile(ICommContext context) {
			if (System.IO.File.Exists(this.FullPath) && System.IO.File.Exists(m_tempFile))
				System.IO.File.Delete(this.FullPath);
			
			// Overwrites the stored file with the working copy; if m_tempFile is missing, the Copy
			// throws and the original is kept.
			System.IO.File.Copy(m_tempFile, this.FullPath);
			System.IO.File.SetAttributes(this.FullPath, System.IO.FileAttributes.Normal);
		}			

		[LaunchableMethod("FileComm")]
		public virtual void RefreshFile(ICommContext context) {
			if (System.IO.File.Exists(m_tempFile)) {
				System.IO.File.SetAttributes(m_tempFile, System.IO.FileAttributes.Normal);
				System.IO.File.Delete(m_tempFile);
			}
			// Unlike setFile, this name has no original name prefix and is only a random name.
			m_tempFile = this.GetTemporaryDirectory(context) + System.IO.Path.GetRandomFileName();
			System.IO.File.Copy(this.FullPath, m_tempFile);
						
			// Now set the file so its editable
			System.IO.File.SetAttributes(m_tempFile, default(System.IO.FileAttributes));
		}
		
		[LaunchableMethod("FileComm")]
		public virtual void RemoveTemp(ICommContext context) {
			removeTemp(context);			
		}

		[LaunchableMethod("FileComm")]
		public virtual void RemoveFile(ICommContext context) {
			removeFile(context);			
		}
		#endregion
		#region Properties
		[StateProperty(FieldTypes.String255)]
		[Category("FileComm")]
		[Description("Original full path of the object")]
		public virtual string FullPath {
			get { return m_fullpath; }
			set { m_fullpath = value; }
		}

		[StateProperty(FieldTypes.String50)]
		[Category("FileComm")]
		[Description("")]
		public virtual string StorageName {
			get { 
				// The random name is created lazily on first read and then kept, so it stays
				// stable for the object's lifetime.
				if (string.IsNullOrEmpty(m_storageName)) m_storageName = System.IO.Path.GetRandomFileName();
				return m_storageName; 
			}
			set { m_storageName = value; }
		}
		
		/// <summary>
		/// Filter string of the object: (*.cs;*.xml)
		/// </summary>
		[StateProperty(FieldTypes.String50)]
		[Category("FileComm")]
		[Description("Filter string of the object: (*.cs;*.xml)")]
		public virtual string Filter {
			get { return m_filter; }
			set { m_filter = value; }
		}

		[StateProperty(FieldTypes.String50)]
		[Category("FileComm")]
		[Description("The mime type of the object: html/text")]
		public virtual string MimeType {
			get { return m_mimeType; }
			set { m_mimeType = value; }
		}

		[StateProperty(FieldTypes.Boolean)]
		[Category("FileComm")]
		[Description("True, if binary file")]
		public virtual bool IsBinary {
			get { return m_isBinary; }
			set { m_isBinary = value; }
		}	  
		
		[StateProperty(FieldTypes.Boolean)]
		[Category("FileComm")]
		[Description("True, if monitoring is enabled")]
		public virtual bool EnableMonitoring {
			get { return m_enableMonitoring; }
			set { m_enableMonitoring = value; }
		}
		
		[StateProperty(FieldTypes.Boolean)]
		[Category("FileComm")]
		[Description("")]
		public virtual bool IsVirtual {
			get { return m_isVirtual; }
			set { m_isVirtual = value; }
		}	  

		[StateProperty(FieldTypes.Boolean)]
		[Category("FileComm")]
		[Description("")]
		public virtual bool IsOwner {
			get { return m_isOwner; }
			set { m_isOwner = value; }
		}

		[Category("FileComm")]
		[Description("")]
		public string CurrentTempFile {
			get { return m_tempFile; }
		}

		[Category("FileComm")]
		[Description("")]
		public string CurrentOriginalFile {
			get { return m_originalFile; }
		}
		
		public override Welvoro.Comm.Base.FieldTypes FieldType {
			get {
				return FieldTypes.File;
			}
		}
		
		#endregion
	}
}
