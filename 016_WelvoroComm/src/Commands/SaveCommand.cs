/*
 * Saves the object at DataPath to disk, treating a root document inside a package as that package.
 * Packages are written with CreatePackage to the given FileName, else to the remembered user
 * location if that file exists. Failing both, the sender's FileName field or a PromptForFilename
 * status event decides the outcome. Other objects are saved only when a file name is given. Undo
 * snapshots are suspended for the run and resumed in the finally block, and completed saves raise
 * SaveEnd then Idle.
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
using System.Windows.Forms;


namespace Welvoro.Comm.Commands
{
	public class SaveCommand : ModelCommand
	{
		protected SaveStatus m_currentStatus = SaveStatus.Idle;
		protected string m_filename = null;
		bool m_overwrite = true;

		[StateProperty(FieldTypes.String50), Category("SaveCommand"),Description("")]
		public SaveStatus Status
		{
			get { return m_currentStatus; }
			set { m_currentStatus = value; }
		}

		[StateProperty(FieldTypes.Text), Category("SaveCommand"),Description("")]
		public virtual string FileName
		{
			get { return m_filename; }
			set { m_filename = value; }
		}

		[StateProperty(FieldTypes.Boolean)]
		public virtual bool Overwrite
		{
			get { return m_overwrite; }
			set { m_overwrite = value;}		
		}

		public SaveCommand()
		{
			CommandKey = "SaveFile";
            m_dataArgPropertyNames = "DataPath,Status,FileName,Overwrite";
		}

		protected override void run(ICommBase sender, CommandEventArgs args)
		{
			// Suspend Recycle Library.
			args.Context.CurrentApplication.GetRecycleLibrary().SuspendTakingSnapShots(args.Context);

			try
			{
				// DataPath and FileName from args.Data only fill empty values and are stored back
				// into the properties.
				string dataPath = DataPath;
				string fileName = FileName;

				// Try and find the Path in Data
				if ((String.IsNullOrEmpty(dataPath)) && args.Data.ContainsKey("DataPath"))
				{
					dataPath = DataPath = (string)args.Data["DataPath"];
				}

				// Try and find the Filename in Data
				if ((String.IsNullOrEmpty(fileName)) && args.Data.ContainsKey("FileName"))
				{
					fileName = FileName = (string)args.Data["FileName"];
				}

				// Without a path the save ends at once, yet Status still goes SaveEnd then Idle.
				// An empty FileName alone does not stop a package save.
				if (String.IsNullOrEmpty(dataPath))
				{
					fireStartLongOperationEvent(args.Context);
					PushReporter(args.Context);
					Status = SaveStatus.SaveEnd;
					RaiseEvent(this, args.Context);
					Status = SaveStatus.Idle;
					RaiseEvent(this, args.Context);
					DataPath = "";
					ResultData = "";
					PopReporter(args.Context);
					fireEndLongOperationEvent(args.Context);
					return;
				}

				fireStartLongOperationEvent(args.Context);

				PushReporter(args.Context);


				List<ICommBase> dest = PathComm.FindObjects(dataPath, args.Context);



				// Zero or several matches skip the save: the reporter is popped and the long
				// operation ended, with no status events.
				if (dest.Count == 1)
				{

					ICommBase dataObject = dest[0];

					// A root document that is not itself a package but sits directly under one is
					// replaced by its parent. Saving such a document inside package P therefore
					// calls P.CreatePackage.
					if (!(dataObject is IPackageComm) && dataObject is IRootDocumentComm)
					{
						IRootDocumentComm doc = dataObject as IRootDocumentComm;
						if (doc.Parent is IPackageComm)
						{
							dataObject = doc.Parent;
						}
					}
					if (dataObject is IPackageComm)
					{
						// CleanUpReports is raised before any package write.
						Status = SaveStatus.CleanUpReports;
						RaiseEvent(this, args.Context);

						IPackageComm Package = dataObject as IPackageComm;
						// File sources in order: the explicit file name; then the last user-set
						// location, if the sender has no FileName field and that file exists;
						// otherwise the sender's FileName field or a filename prompt.
						if (!String.IsNullOrEmpty(fileName))
						{
							Package.CreatePackage(fileName, args.Context);
						}
						else if (!(sender as IContainerComm).HasFieldName("FileName") &&
							!String.IsNullOrEmpty(Package.LastKnownUserSetFileLocation) &&
							File.Exists(Package.LastKnownUserSetFileLocation))
						{
							Package.CreatePackage(Package.LastKnownUserSetFileLocation, args.Context);
						}
						else
						{
							bool newSave = false;
							bool saveToUserSelectedLocation = false;
							// Update FileName from Container
							if (sender is IContainerComm && (sender as IContainerComm).HasFieldName("FileName"))
							{
								// An empty FileName field on the sender clears the remembered
								// location and ends with SaveEnd and Idle without writing. newSave
								// then skips the rest.
								if(string.IsNullOrEmpty((string)(sender as IContainerComm).GetPropertyOrAtomValue("FileName", true)))
								{
									// This always promps for file name unless one is passed in.
									// Catch the blank here and flag to keep from saving again.
									// This allows us to be put into the save prompt.
									newSave = true;
									Package.LastKnownUserSetFileLocation = "";
									Status = SaveStatus.SaveEnd;
									RaiseEvent(this, args.Context);
									Status = SaveStatus.Idle;
									RaiseEvent(this, args.Context);

								}
								else
								{
									// A non-empty field becomes the remembered location, and its
									// name without extension the short name: a path ending in
									// Plan.pkg gives Plan.
									Package.LastKnownUserSetFileLocation = (string)(sender as IContainerComm).GetPropertyOrAtomValue("FileName", true);
									Package.LastKnownShortFileName = System.IO.Path.GetFileNameWithoutExtension(Package.LastKnownUserSetFileLocation);
									saveToUserSelectedLocation = true;
								}
							}
							if (!newSave)
							{
								// Status equals PromptForFilename here only if it changed after
								// being set to CleanUpReports above. A write also needs a
								// remembered location, and it renames the package after the file
								// and clears all snapshots.
								if (saveToUserSelectedLocation || Status == SaveStatus.PromptForFilename)
								{
									if (!String.IsNullOrEmpty(Package.LastKnownUserSetFileLocation))
									{
                                        Package.Name = System.IO.Path.GetFileNameWithoutExtension(Package.LastKnownUserSetFileLocation);
                                        Package.CreatePackage(Package.LastKnownUserSetFileLocation, args.Context);
										args.Context.CurrentApplication.GetRecycleLibrary().ClearAllSnapShots(args.Context);
										Status = SaveStatus.SaveEnd;
										RaiseEvent(this, args.Context);
										Status = SaveStatus.Idle;
										RaiseEvent(this, args.Context);
									}
								}
								else
								{

									// The short name falls back to this command's Name.
									// PromptForFilename is raised between PopReporter and
									// PushReporter, so the reporter is off the stack while
									// listeners handle it, and nothing is written in this run.
									if (String.IsNullOrEmpty(Package.LastKnownShortFileName))
									{
										Package.LastKnownShortFileName = Name;
									}
									PopReporter(args.Context);
									Status = SaveStatus.PromptForFilename;
									RaiseEvent(this, args.Context);
									PushReporter(args.Context);
								}
							}
						}

						// Runs after every package branch, including the prompt and empty-field
						// ones that wrote nothing.
						Package.UpdateDisplayName(args.Context);
					}
					else if (!String.IsNullOrEmpty(fileName))
					{
						// A non-package object with an empty file name writes nothing and raises
						// no status. A document under a package writes the whole package to
						// fileName, a document without one saves itself, and any other object goes
						// through CommFactory.SaveCommToDisk.
						if (dataObject is IDocumentComm)
						{
							if (dataObject.Parent is IPackageComm)
							{
								Status = SaveStatus.CleanUpReports;
								RaiseEvent(this, args.Context);
								(dataObject.Parent as IPackageComm).CreatePackage(fileName, args.Context);
								args.Context.CurrentApplication.GetRecycleLibrary().ClearAllSnapShots(args.Context);
							}
							else
							{
								(dataObject as IDocumentComm).Save(fileName);
							}
						}
						else
						{
							CommFactory.SaveCommToDisk(fileName, dataObject, args.Context);
						}
						Status = SaveStatus.SaveEnd;
						RaiseEvent(this, args.Context);
						Status = SaveStatus.Idle;
						RaiseEvent(this, args.Context);
					}

				}
				// Reached on every path except the early return, which did its own pop and end
				// event. An exception skips these lines, and only the finally block runs.
				PopReporter(args.Context);
				fireEndLongOperationEvent(args.Context);
			}
			finally
			{
				// Resume Recycle Library.
				args.Context.CurrentApplication.GetRecycleLibrary().ResumeTakingSnapShots(args.Context);
								
			}
			
		}

	
	}
}
