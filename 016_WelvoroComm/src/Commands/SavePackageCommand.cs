/*
 * Saves the package that owns the object found at DataPath. The target file comes from this
 * command's FileName, the args data, the sender's FileName field or the package's last known
 * location, and if none applies the command asks for a name. Progress is signalled by setting
 * Status and calling RaiseEvent, moving through CleanUpReports, PromptForFilename, SaveEnd and
 * Idle. Snapshot taking in the recycle library is suspended for the whole run and resumed on every
 * exit path, and all snapshots are cleared after a completed run. A long-operation event and a
 * pushed reporter bracket the search and the save.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;

namespace Welvoro.Comm.Commands
{
    public class SavePackageCommand:SaveCommand
    {
        /// <summary>
        /// When true, the command's own FileName is ignored, so the name must come from the args
        /// data or from the sender.
        /// </summary>
        private bool m_saveAs;
        [StateProperty(FieldTypes.Boolean)]
        [Category("SaveCommand")]
        [Description("")]
        public bool SaveAs
        {
            get { return m_saveAs; }
            set { m_saveAs = value; }
        }

        public SavePackageCommand()
        {
            CommandKey= "SaveFile";
            m_dataArgPropertyNames = "DataPath,Status,FileName,SaveAs";
        }
        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            ((DocumentComm)args.Context.CurrentRootDocument).ReportStages = ReportStage.NotStarted;
            // Suspended before the try, so the finally can resume it however the method leaves.
            args.Context.CurrentApplication.GetRecycleLibrary().SuspendTakingSnapShots(args.Context);
            bool isCompleted = false;
            try
            {
                string path = DataPath;
                // Stored DataPath and FileName take precedence. The args data values are used only
                // when those are empty, and they are then written back to the properties.
                string fileName = SaveAs ? string.Empty : FileName;
                if (string.IsNullOrEmpty(path))
                {
                    if (args.Data.ContainsKey("DataPath"))
                    {
                        path = DataPath = (string)args.Data["DataPath"];
                    }
                }
                if (string.IsNullOrEmpty(fileName))
                {
                    if (args.Data.ContainsKey("FileName"))
                    {
                        fileName = FileName = (string)args.Data["FileName"];
                    }
                }
                // Returning here still resumes snapshots through the finally. The long-operation
                // event and the reporter have not started yet, so nothing else needs undoing.
                if (string.IsNullOrEmpty(path))
                {
                    return;
                }
                fireStartLongOperationEvent(args.Context);
                PushReporter(args.Context);
                // Exactly one match is required; zero or several matches add the "Could not find
                // package" error.
                List<ICommBase> nodes = PathComm.FindObjects(path, args.Context);
                if (nodes.Count == 1)
                {
                    ICommBase node = nodes[0];
                    // A root document whose parent is a package is promoted to that package, so
                    // saving from the document saves the whole package.
                    if (!(node is IPackageComm) && node is IRootDocumentComm)
                    {
                        IRootDocumentComm comm = (IRootDocumentComm)node;
                        if (comm.Parent is IPackageComm)
                        {
                            node = comm.Parent;
                        }
                    }
                    if (node is IPackageComm)
                    {
                        // Save dialogs get a CleanUpReports notification before anything is
                        // written.
                        if (sender.Name == "SaveDialog" || sender.Name == "SaveAsDialog")
                        {
                            Status = SaveStatus.CleanUpReports;
                            RaiseEvent(this, args.Context);
                        }
                        IPackageComm package = (IPackageComm)node;
                        // The file is chosen in this order: an explicit fileName; otherwise the
                        // last known location, if it still exists on disk and the sender has no
                        // FileName field; otherwise the prompt flow below.
                        if (!string.IsNullOrEmpty(fileName))
                        {
                            package.CreatePackage(fileName, args.Context);
                        }
                        else if (!(sender is IContainerComm && ((IContainerComm)sender).HasFieldName("FileName")) && !string.IsNullOrEmpty(package.LastKnownUserSetFileLocation) && File.Exists(package.LastKnownUserSetFileLocation))
                        {
                            package.CreatePackage(package.LastKnownUserSetFileLocation, args.Context);
                        }
                        else
                        {
                            // ranEnd marks a sender whose FileName field is empty. In that case
                            // the last known location is cleared and Status goes to SaveEnd and
                            // then Idle, without saving.
                            bool ranEnd = false;
                            bool gotFilename = false;
                            if (sender is IContainerComm && ((IContainerComm)sender).HasFieldName("FileName"))
                            {
                                if (string.IsNullOrEmpty((string)((IContainerComm)sender).GetPropertyOrAtomValue("FileName", true)))
                                {
                                    ranEnd = true;
                                    package.LastKnownUserSetFileLocation = "";
                                    Status = SaveStatus.SaveEnd;
                                    RaiseEvent(this, args.Context);
                                    Status = SaveStatus.Idle;
                                    RaiseEvent(this, args.Context);

                                }
                                else
                                {
                                    package.LastKnownUserSetFileLocation = (string)((IContainerComm)sender).GetPropertyOrAtomValue("FileName", true);
                                    package.LastKnownShortFileName = System.IO.Path.GetFileNameWithoutExtension(package.LastKnownUserSetFileLocation);
                                    // The sender supplied a path, so it becomes the last known
                                    // location and its name without extension becomes the short
                                    // name.
                                    gotFilename = true;
                                }
                            }
                            if (!ranEnd)
                            {
                                // A save happens when a name was just obtained, or when an earlier
                                // run left Status at PromptForFilename and a last known location
                                // is now set.
                                if (gotFilename || Status == SaveStatus.PromptForFilename)
                                {
                                    if (!string.IsNullOrEmpty(package.LastKnownUserSetFileLocation))
                                    {
                                        package.Name = System.IO.Path.GetFileNameWithoutExtension(package.LastKnownUserSetFileLocation);
                                        
                                        package.CreatePackage(package.LastKnownUserSetFileLocation, args.Context);
                                        package.SaveNew = false;
                                        // After saving, FileName holds the path used, so the next
                                        // run without SaveAs saves straight to it.
                                        FileName = package.LastKnownUserSetFileLocation;

                                        Status = SaveStatus.SaveEnd;
                                        RaiseEvent(this, args.Context);
                                        Status = SaveStatus.Idle;
                                        RaiseEvent(this, args.Context);
                                    }
                                }
                                else
                                {
                                    // No path is known yet, so the short name defaults to this
                                    // command's Name and a PromptForFilename event asks for one;
                                    // nothing is saved on this run.
                                    if (string.IsNullOrEmpty(package.LastKnownShortFileName))
                                    {
                                        package.LastKnownShortFileName = Name;
                                    }
                                    Status = SaveStatus.PromptForFilename;
                                    RaiseEvent(this, args.Context);
                                    
                                }

                            }


                        }
                        package.UpdateDisplayName(args.Context);
                        
                    }
                    else if (!string.IsNullOrEmpty(fileName))
                    {
                        //must be saving a new package, with whatever document is selected
                        if (node is IDocumentComm)
                        {

                            // With a file name but no package match, a document whose parent is a
                            // package still saves that parent; anything else adds an error.
                            if (node.Parent is IPackageComm)
                            {
                                if (sender.Name == "SaveDialog" || sender.Name == "SaveAsDialog")
                                {
                                    Status = SaveStatus.CleanUpReports;
                                    RaiseEvent(this, args.Context);
                                }
                                IPackageComm package = (IPackageComm)node.Parent;
                                package.CreatePackage(fileName, args.Context);
                                package.UpdateDisplayName(args.Context);
                            }
                            else
                            {
                                args.Context.CurrentApplication.GetMessageLibrary().AddError("Cannot Save Package", "This object is not part of a package.\n" + ((IDocumentComm)node).Path, args.Context);
                            }
                        }
                        else
                        {
                            args.Context.CurrentApplication.GetMessageLibrary().AddError("Cannot Save Package", "This object is not part of a package.\n" + node.ToString(), args.Context);
                        }
                    }
                    else
                    {
                        args.Context.CurrentApplication.GetMessageLibrary().AddError("Cannot Save Package", "An unknown problem has occurred.\n" + node.ToString(), args.Context);
                    }
                }
                else
                {
                    args.Context.CurrentApplication.GetMessageLibrary().AddError("Cannot Save Package", "Could not find package.\n" + path, args.Context);
                }
                PopReporter(args.Context);
                fireEndLongOperationEvent(args.Context);
                // Resumed before isCompleted is set and before ClearAllSnapShots. The finally
                // resumes snapshots only when this point was not reached.
                args.Context.CurrentApplication.GetRecycleLibrary().ResumeTakingSnapShots(args.Context);
                isCompleted = true;
                args.Context.CurrentApplication.GetRecycleLibrary().ClearAllSnapShots(args.Context);
            }
            finally
            {
                if (!isCompleted)
                {
                    args.Context.CurrentApplication.GetRecycleLibrary().ResumeTakingSnapShots(args.Context);
                    
                }
            }
        }
    }
}
