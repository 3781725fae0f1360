/*
 * Opens a file into the object found at DataPath and picks the load route by the target's type. A
 * package or an application reads a whole package, which becomes the active package, and its
 * newest root document becomes current. Documents and other containers load the file as a child.
 * Inputs come from the first command-line argument, then the sender's fields, then args.Data, and
 * are written back into the state properties. Undo snapshots are suspended for the whole run and
 * resumed on every exit, either by an early-exit path that sets doFinally or by the finally block.
 * Listeners follow progress through Status, which goes OpenStart, OpenEnd, Idle.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using System.ComponentModel;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Commands
{
	public class OpenCommand : ModelCommand
	{
		/// <summary>
		/// Backs Status. run sets it before each RaiseEvent, so listeners reading Status see the
		/// current phase of the open.
		/// </summary>
		protected OpenStatus m_currentStatus = OpenStatus.Idle;
		protected string m_filename = null;
        /// <summary>
        /// When true, the opened package loses both file locations, gets SaveNew and is marked
        /// modified, so a later save does not go back to the source file.
        /// </summary>
        protected bool m_needsRenaming = false;

		protected bool m_overwrite = false;
		/// <summary>
		/// Passed to LoadCommAsChild for document, GUID and container targets. In the fallback
		/// branch it makes the loaded container's first child the object used.
		/// </summary>
		protected bool m_ignoreParentInXML = false;
		
		[StateProperty(FieldTypes.String50), Category("OpenCommand")
		,Description("")]
		public OpenStatus Status
		{
			get { return m_currentStatus; }
			set { m_currentStatus = value; }
		}

		[StateProperty(FieldTypes.Text), Category("OpenCommand")
		,Description("")]
		public virtual string FileName
		{
			get { return m_filename; }
			set { m_filename = value; }
		}

		[StateProperty(FieldTypes.Boolean), Category("OpenCommand")
		,Description("")]
		public virtual bool Overwrite
		{
			get { return m_overwrite; }
			set { m_overwrite = value;}		
		}

		[StateProperty(FieldTypes.Boolean), Category("OpenCommand")
		,Description("")]
		public virtual bool IgnoreParentInXML
		{
			get { return m_ignoreParentInXML; }
			set { m_ignoreParentInXML = value;}		
		}

        [StateProperty(FieldTypes.Boolean), Category("OpenCommand")
        , Description("")]
        public bool NeedsRenaming
        {
            get { return m_needsRenaming; }
            set { m_needsRenaming = value;}
        }

        public OpenCommand()
		{
			CommandKey = "Open";
			m_currentStatus = OpenStatus.Idle;
            // Comma-separated list of the state properties used as this command's data arguments.
            m_dataArgPropertyNames = "DataPath,Status,FileName,Overwrite,IgnoreParentInXML,ResultData,NeedsRenaming";
		}

		protected override void run(ICommBase sender, CommandEventArgs args)
		{
			// Suspend Recycle Library.
			args.Context.CurrentApplication.GetRecycleLibrary().SuspendTakingSnapShots(args.Context);

			// Set once an exit path has called ResumeTakingSnapShots itself, so the finally block
			// resumes only when none did, such as after the return for a non-unique DataPath or an
			// exception.
			bool doFinally = false;
			try
			{

				// Initialize Variables.
				string dataPath = this.DataPath;
				string fileName = this.FileName;

				bool addFileName = false;

				// Handle command line arguments.
				if (args.Context.CurrentMainApplication.CommandLineArguments.Count > 0 &&
					args.Context.CurrentMainApplication.CommandLineArguments[0].Length > 0)
				{
					// A non-empty first command-line argument replaces FileName. The slot is
					// blanked so a later Open does not reopen it, and addFileName later clears the
					// current package's modified flag so no save prompt blocks the open.
					fileName = args.Context.CurrentMainApplication.CommandLineArguments[0];
					addFileName = true;
					args.Context.CurrentMainApplication.CommandLineArguments[0] = "";
				}

				
				// Get new overwrite value.
				object objOverwrite = null;
				bool boolOverwrite = this.Overwrite;
				
				object objIgnoreParentInXML = null;
				bool boolIgnoreParentInXML = this.IgnoreParentInXML;
				// Check Overwrite and read it.
				if(sender is IContainerComm)
				{
					// Fields on a container sender override the command's values and are stored
					// back into the properties. A value of another type, e.g. a non-string
					// FileName, is ignored. This runs after the command-line step, so a string
					// FileName here replaces the command-line path while addFileName stays true.
					ICommBase sen = sender;
					object objDataPath = sen.GetPropertyOrAtomValue("DataPath", false);
					if(objDataPath is string)
					{
						dataPath = this.DataPath = objDataPath as string;
					}
					
					object objFileName = sen.GetPropertyOrAtomValue("FileName", false);
					if(objFileName is string)
					{
						fileName = this.FileName = objFileName as string;
					}

					objOverwrite = sen.GetPropertyOrAtomValue("Overwrite", false);
					if( objOverwrite is bool)
					{
						this.Overwrite = (bool)objOverwrite;
					}
					
					objIgnoreParentInXML = sen.GetPropertyOrAtomValue("IgnoreParentInXML", false);
					if( objIgnoreParentInXML is bool)
					{
						this.IgnoreParentInXML = (bool)objIgnoreParentInXML;
					}


				}
				// Try and find the Path in Data
				if((String.IsNullOrEmpty(dataPath)) && args.Data.ContainsKey("DataPath"))
				{
					dataPath = this.DataPath = (string)args.Data["DataPath"];
				}

				// Try and find the Filename in Data
				if((String.IsNullOrEmpty(fileName)) && args.Data.ContainsKey("FileName"))
				{
					fileName = this.FileName = (string)args.Data["FileName"];
				}

				// Update Overwrite variable from Data.
				if (args.Data.ContainsKey("Overwrite"))
				{
					// Unlike the path and file name, these flags from args.Data replace whatever
					// the sender gave. The cast throws if the entry is not a boxed bool.
					this.Overwrite = (bool)args.Data["Overwrite"];
				}

				// Update IgnoreParentInXML variable from Data.
				if (args.Data.ContainsKey("IgnoreParentInXML"))
				{
					this.IgnoreParentInXML = (bool)args.Data["IgnoreParentInXML"];
				}

				// A missing path or file name ends the command but still raises OpenEnd then Idle,
				// so listeners see a finished open. DataPath and ResultData are then cleared.
				if( (String.IsNullOrEmpty(dataPath) ) || (String.IsNullOrEmpty(fileName) ) )
				{
					// Resume Recycle Library.
					args.Context.CurrentApplication.GetRecycleLibrary().ResumeTakingSnapShots(args.Context);
					doFinally = true;

					this.fireStartLongOperationEvent(args.Context);
					this.PushReporter(args.Context);
					this.m_currentStatus = OpenStatus.OpenEnd;
					this.RaiseEvent(this, args.Context);
                    this.m_currentStatus = OpenStatus.Idle;
					this.RaiseEvent(this, args.Context);
					this.DataPath = "";
					this.ResultData = "";
					this.PopReporter(args.Context);
					this.fireEndLongOperationEvent(args.Context);
					return;
				}

				// Visit the destination object.
				List<ICommBase> dest = PathComm.FindObjects(dataPath,args.Context);
				// FindObjects may match zero or several objects, and only a single match is
				// opened. Any other count returns with no status events and leaves the snapshot
				// resume to the finally block.
				if (dest.Count != 1)
				{
					return;
				}
				// Close previous Package if Modified.
				IPackageComm Package = args.Context.CurrentPackage;

				// An open from the command line drops the current package's unsaved changes
				// without asking.
				if (addFileName && Package != null)
				{
					Package.IsModified = false;
				}

				if (Package != null && Package.IsModified)
				{
					// When IsOkToRemove refuses, the open is abandoned with the same OpenEnd and
					// Idle cycle, and the current package stays loaded.
					if (!Package.IsOkToRemove(true, args.Context))
					{
						this.fireStartLongOperationEvent(args.Context);
						this.PushReporter(args.Context);
						this.m_currentStatus = OpenStatus.OpenEnd;
						this.RaiseEvent(this, args.Context);
						this.m_currentStatus = OpenStatus.Idle;
						this.RaiseEvent(this, args.Context);
						this.DataPath = "";
						this.ResultData = "";
						this.PopReporter(args.Context);
						this.fireEndLongOperationEvent(args.Context);
						// Resume Recycle Library.
						args.Context.CurrentApplication.GetRecycleLibrary().ResumeTakingSnapShots(args.Context);
						doFinally = true;
						return;
					}
					Package.IsModified = false;
				}

				if (Package != null)
				{
					if (args.Context.CurrentApplication.IsRunningInDebugMode(args.Context))
					{
						// In debug mode a duplicate named with a " Copy" suffix, e.g. "Plan" gives
						// "Plan Copy", goes to the recycle library before the package is detached
						// and closed.
						args.Context.CurrentApplication.GetRecycleLibrary().RecycleObject((IGuidComm)Package.Duplicate(Package.Name + " Copy"), args.Context);
					}

					Package.DetachObject(true, args.Context);
					Package.CloseOut(args.Context);
				}

				// OpenStart is raised before the long-operation event and reporter push. The
				// matching PopReporter and OpenEnd come after the type-specific load.
				this.m_currentStatus = OpenStatus.OpenStart;
				this.RaiseEvent(this, args.Context);
				
				this.fireStartLongOperationEvent(args.Context);
				this.PushReporter(args.Context);

				ICommBase dataObject = dest[0];

				// A missing file only adds an error when a message library exists. The command
				// still ends with OpenEnd and Idle, and ResultData keeps its previous value.
				if (!File.Exists(fileName))
				{
					if (args.Context.CurrentApplication.GetMessageLibrary() != null)
					{
						args.Context.CurrentApplication.GetMessageLibrary().AddError("File Missing","Trying to open file that doesn't exist. \n(" + fileName + ")", args.Context);
					}
				}
				else if (dataObject is IPackageComm || dataObject is IApplicationComm)
				{
					IPackageComm openedPackage = null;
					if (dataObject is IPackageComm)
					{
						openedPackage = dataObject as IPackageComm;
					}
					else
					{
						// An application target gets a new package from AddPackage, which then
						// reads the file.
						openedPackage = (dataObject as IApplicationComm).AddPackage(args.Context);
					}

					openedPackage.GetPackage(fileName, args.Context);
                    if (!NeedsRenaming)
                    {
                        openedPackage.LastKnownUserSetFileLocation = fileName;
                    }
                    else
                    {
                        openedPackage.LastKnownUserSetFileLocation = "";
                        openedPackage.LastKnownFileLocation = "";
                        openedPackage.SaveNew = true;
                    }
                    // Keeps the root document with the latest ModificationDate. Because the test
                    // is strict, ties keep the first one found: with times t1 < t2 = t3 the t2
                    // document wins. A package with no documents, or only documents at
                    // DateTime.MinValue, leaves maxDateDoc null.
                    DateTime maxDate = DateTime.MinValue;
					IRootDocumentComm maxDateDoc = null;
					foreach (IRootDocumentComm document in openedPackage.GetCommChildren<IRootDocumentComm>())
					{
						if (document.ModificationDate > maxDate)
						{
							maxDate = document.ModificationDate;
							maxDateDoc = document;
						}

					}

					

					// The package and document are written into args.Context, CurrentContext and
					// the session's context. When maxDateDoc is null, args.Context and the session
					// get a null current document, while CurrentContext keeps its previous one.
					args.Context.CurrentPackage = openedPackage;
					CurrentContext.CurrentPackage = openedPackage;
					openedPackage.SetAsActivePackage(args.Context);

					if (maxDateDoc != null)
					{
						ResultData = maxDateDoc.GUID;
						CurrentContext.CurrentDocument = maxDateDoc;
						CurrentContext.CurrentRootDocument = maxDateDoc;
						args.Context.CurrentDocument = maxDateDoc;
						args.Context.CurrentRootDocument = maxDateDoc;
					}

					if (NeedsRenaming)
					{
						// Set after SetAsActivePackage, so the renamed package is left marked as
						// modified.
						openedPackage.IsModified = true;
					}

					args.Context.CurrentApplication.Session.CurrentContext.CurrentPackage = openedPackage;
					args.Context.CurrentApplication.Session.CurrentContext.CurrentDocument = maxDateDoc;
					args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument = maxDateDoc;
					
					args.Context.CurrentPackage = openedPackage;
					args.Context.CurrentDocument = maxDateDoc;
					args.Context.CurrentRootDocument = maxDateDoc;
				}
				else if (dataObject is IDocumentComm)
				{
					(dataObject as IDocumentComm)
						.LoadCommAsChild(fileName, IgnoreParentInXML, args.Context);
					ResultData = (dataObject as IDocumentComm).GUID;
				}
				else if (dataObject is IGuidComm)
				{
					(dataObject as IGuidComm)
						.LoadCommAsChild(fileName, IgnoreParentInXML, args.Context);
					ResultData = (dataObject as IGuidComm).GUID;
				}
				else if (dataObject is IContainerComm)
				{
					(dataObject as IContainerComm)
						.LoadCommAsChild(fileName, IgnoreParentInXML, args.Context);
					// A container target reports the path GuidPath builds from it instead of a
					// GUID.
					ResultData = new GuidPath(dataObject).GetPathFromLastGuid();
				}
				else
				{
					// Try to open a saved blank document
					ICommBase dataObj = CommFactory.LoadCommFromDisk(fileName, args.Context);
					IContainerComm container = null;
					if (dataObj is IContainerComm)
					{
						container = dataObj.AsContainer;

						if (this.IgnoreParentInXML)
						{
							dataObj = container[0];
							if (dataObj is IContainerComm)
							{
								container = dataObj.AsContainer;
							}
						}

					}
					bool ovrt = this.Overwrite;
					ResultData = new GuidPath(dataObject).GetPathFromLastGuid();
				}

				// The reporter is popped and OpenEnd raised before snapshots resume. After a
				// package open all snapshots are then cleared, and Status finally returns to Idle.
				this.PopReporter(args.Context);
				this.m_currentStatus = OpenStatus.OpenEnd;
				this.RaiseEvent(this, args.Context);
				this.fireEndLongOperationEvent(args.Context);

				// Resume Recycle Library.
				args.Context.CurrentApplication.GetRecycleLibrary().ResumeTakingSnapShots(args.Context);
				doFinally = true;

				if (dataObject is IPackageComm)
				{
					args.Context.CurrentApplication.GetRecycleLibrary().ClearAllSnapShots(args.Context);					
				}
                this.m_currentStatus = OpenStatus.Idle;
                this.RaiseEvent(this, args.Context);

            }
			finally
			{
				// Runs the resume only when no path did it, i.e. after the return for a non-unique
				// DataPath or an exception raised before doFinally was set.
				if (!doFinally)
				{
					args.Context.CurrentApplication.GetRecycleLibrary().ResumeTakingSnapShots(args.Context);
				}				
			}
		}
	}
}
