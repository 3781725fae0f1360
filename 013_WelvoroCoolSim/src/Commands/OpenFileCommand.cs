/*
 * Opens a file into the one object that DataPath resolves to, inside a bracket where snapshot
 * taking is suspended. It resolves the file name and path in order from the command line, then the
 * sender's properties, then the event data. Empty values end with OpenEnd and OpenSuccess events
 * and nothing loaded. Otherwise it may prompt about unsaved changes and closes out the current
 * package. It then loads the file in a way chosen by the found object's kind, sets ResultData, and
 * resets this process's AVZServer session folder before running InitializeServerCommand. The
 * finally block resumes snapshots on any exit that has not already done so, including exceptions.
 */
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Utils;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.IO.Compression;
using System.Runtime.InteropServices;
using System.Windows.Forms;
namespace Welvoro.CoolSim.Commands
{
  /// <summary>
  /// Command to open a file
  /// </summary>
  internal class OpenFileCommand : OpenCommand
  {
    #region Methods

    protected override void run(ICommBase sender, CommandEventArgs args)
    {
      CoolSimApplication currentApplication = (CoolSimApplication)args.Context.CurrentApplication;

      ApplicationViewSpec currentApp = (ApplicationViewSpec)currentApplication.AppSpec;
      FileGroupingComm reportGroup = (FileGroupingComm)((CoolSimPackage)((currentApplication).CurrentContext.CurrentPackage))?.GetChildByName("Report");
      args.Context.CurrentApplication.GetRecycleLibrary().SuspendTakingSnapShots(args.Context);
      // Every early return resumes snapshots itself and sets this flag, so the finally block
      // resumes them only on a path that has not, such as an exception or a DataPath matching zero
      // or several objects.
      bool completed = false;
      try
      {
        string dataPath = DataPath;
        string fileName = FileName;
        bool bOverwriteDataPath = false;
        // A file passed on the command line (not an option the start has handled, such as
        // -nosplash) takes priority over FileName. The argument is then blanked so later opens do
        // not reuse it, and the unsaved-changes prompt is skipped.
        if (args.Context.CurrentMainApplication.CommandLineArguments.Count > 0 && args.Context.CurrentMainApplication.CommandLineArguments[0].Length > 0 && !args.Context.CurrentMainApplication.CommandLineArgHandled[0])
        {
          fileName = args.Context.CurrentMainApplication.CommandLineArguments[0];
          FileName = fileName;
          bOverwriteDataPath = true;
          args.Context.CurrentMainApplication.CommandLineArguments[0] = "";
        }

        // This stays null when the main application is not a CoolSimApplication, so the power-view
        // hiding below is skipped through the null-conditional call.
        CoolSimApplication currentCRMApplication = null;
        if (args.Context.CurrentMainApplication is CoolSimApplication)
        {
          currentCRMApplication = (CoolSimApplication)args.Context.CurrentMainApplication;
        }
        bool overwrite = Overwrite;
        bool ignoreParentInXML = IgnoreParentInXML;
        List<ICommBase> children;
        // DataPath set...look it up...
        if (sender is IContainerComm)
        {
          // Sender values override the command line, so a string FileName on the sender replaces a
          // command-line file. A value of the wrong type, including null, fails the type test and
          // leaves the current setting unchanged.
          ICommBase sCommBase = (sender as IContainerComm);
          object dataPathObject = sCommBase.GetPropertyOrAtomValue("DataPath", false);
          if (dataPathObject is string)
          {
            dataPath = DataPath = (string)dataPathObject;
          }

          object sFileName = sCommBase.GetPropertyOrAtomValue("FileName", false);
          if (sFileName is string)
          {
            fileName = FileName = (string)sFileName;
          }

          object rOverwrite = sCommBase.GetPropertyOrAtomValue("Overwrite", false);
          if (rOverwrite is bool)
          {
            bool currentOverwrite = (bool)rOverwrite;
            Overwrite = currentOverwrite;
          }

          object rIgnoreParentInXML = sCommBase.GetPropertyOrAtomValue("IgnoreParentInXML", false);
          if (rIgnoreParentInXML is bool)
          {
            bool currentIgnoreParentInXML = (bool)rIgnoreParentInXML;
            IgnoreParentInXML = currentIgnoreParentInXML;
          }
        }

        // The data dictionary only fills paths still empty, but Overwrite and IgnoreParentInXML
        // from data always override.
        if (String.IsNullOrEmpty(dataPath) && args.Data.ContainsKey("DataPath"))
        {
          dataPath = DataPath = (string)args.Data["DataPath"];
        }

        // Example: the command line gives a.csim, the sender gives b.csim and the data holds
        // c.csim. The file name ends as b.csim, because this test sees it is no longer empty.
        if (String.IsNullOrEmpty(fileName) && args.Data.ContainsKey("FileName"))
        {
          fileName = FileName = (string)args.Data["FileName"];
        }

        if (args.Data.ContainsKey("Overwrite"))
        {
          // The unboxing throws InvalidCastException if the data entry is not a bool; the finally
          // block then still resumes snapshots.
          bool currentOverwrite = (bool)args.Data["Overwrite"];
          Overwrite = currentOverwrite;
        }

        if (args.Data.ContainsKey("IgnoreParentInXML"))
        {
          bool currentIgnoreParentIsXML = (bool)args.Data["IgnoreParentInXML"];
          IgnoreParentInXML = currentIgnoreParentIsXML;
        }
        // With no path or no file there is nothing to open. Snapshots are resumed, then OpenEnd
        // and OpenSuccess are raised inside a long-operation bracket, and DataPath and ResultData
        // are emptied before returning.
        if (String.IsNullOrEmpty(dataPath) || String.IsNullOrEmpty(fileName))
        {
          args.Context.CurrentApplication.GetRecycleLibrary().ResumeTakingSnapShots(args.Context);
          completed = true;
          fireStartLongOperationEvent(args.Context);
          PushReporter(args.Context);
          Status = OpenStatus.OpenEnd;
          RaiseEvent(this, args.Context);
          Status = OpenStatus.OpenSuccess;
          RaiseEvent(this, args.Context);
          DataPath = "";
          ResultData = "";
          PopReporter(args.Context);
          fireEndLongOperationEvent(args.Context);
          return;
        }
        else
        {
          // Find the object withthe datapath
          children = PathComm.FindObjects(dataPath, args.Context);
          // If the datapath found exactly one object then continue
          if (children.Count == 1)
          {
            // This block is reached only when the path matched exactly one object. With zero or
            // several matches no open events are raised, and only the SurfacePlot reset and the
            // finally block run.
            IPackageComm activePackage = args.Context.CurrentPackage;
            // Check if the current package is modified, ask the user what to do and act accordingly.
            if (bOverwriteDataPath)
            {
              if (activePackage != null)
              {
                activePackage.IsModified = false;
                activePackage.IsPostModified = false;
                activePackage.IsModelModified = false;
              }
            }

            // IsModelModified on its own does not bring up the prompt; only IsModified or
            // IsPostModified do.
            if (activePackage != null && (activePackage.IsModified || activePackage.IsPostModified))
            {
              // A refusal cancels the open and leaves the current package loaded. It raises the
              // same OpenEnd and OpenSuccess sequence as the empty-path exit, with ResultData
              // emptied.
              if (!activePackage.IsOkToRemove(true, args.Context))
              {
                fireStartLongOperationEvent(args.Context);
                PushReporter(args.Context);
                Status = OpenStatus.OpenEnd;
                RaiseEvent(this, args.Context);
                Status = OpenStatus.OpenSuccess;
                RaiseEvent(this, args.Context);
                DataPath = "";
                ResultData = "";
                PopReporter(args.Context);
                fireEndLongOperationEvent(args.Context);
                args.Context.CurrentApplication.GetRecycleLibrary().ResumeTakingSnapShots(args.Context);
                completed = true;
                return;
              }
              else
              {
                activePackage.IsModified = false;
                activePackage.IsPostModified = false;
                activePackage.IsModelModified = false;
              }
            }
            else
            {
              // Hide the power view
              if (args.Context.CurrentPackage != null && !args.Context.CurrentPackage.IsModified)
              {
                currentCRMApplication?.HidePowerViewIfVisible(args.Context);
              }
            }
            // Delete all existing documents (since we're opening a new one) - save undo files along the way if in debug mode
            if (activePackage != null)
            {
              if (args.Context.CurrentApplication.IsRunningInDebugMode(args.Context))
              {
                // In debug mode a duplicate named after the package plus " Copy" goes to the
                // recycle library before the package is detached and closed out.
                args.Context.CurrentApplication.GetRecycleLibrary().RecycleObject((IGuidComm)activePackage.Duplicate(activePackage.Name + " Copy"), args.Context);
              }

              // Delete all the packages.

              activePackage.DetachObject(true, args.Context);
              activePackage.CloseOut(args.Context);

            }

            // Now indicate that we're about to open a package.
            m_currentStatus = OpenStatus.OpenStart;
            // OpenStart is raised before the long-operation bracket opens. At the end, OpenEnd is
            // raised after PopReporter and before the bracket closes.
            RaiseEvent(this, args.Context);
            fireStartLongOperationEvent(args.Context);
            PushReporter(args.Context);

            // Now check that the file exists...
            ICommBase foundObject = children[0];
            // A missing file only records an error, when a message library exists. By this point
            // the previous package has already been closed out, and the method still runs the
            // session cleanup, the server initialization and the OpenEnd and OpenSuccess events,
            // without setting ResultData.
            if (!File.Exists(fileName))
            {
              if (args.Context.CurrentApplication.GetMessageLibrary() != null)
              {
                args.Context.CurrentApplication.GetMessageLibrary().AddError("File Missing", "Trying to open file that doesn't exist. \n(" + fileName + ")", args.Context);
              }
            }
            else if (foundObject is IPackageComm || foundObject is IApplicationComm)
            {
              IPackageComm newPackage = null;
              // A package or application...
              if (foundObject is IPackageComm)
              {
                newPackage = (IPackageComm)foundObject;
              }
              else
              {
                // An application match gets a new package added to it, and the file is loaded into
                // that package.
                newPackage = ((IApplicationComm)foundObject).AddPackage(args.Context);
              }

              newPackage.GetPackage(fileName, args.Context);
              // With NeedsRenaming, both remembered locations are blanked, SaveNew is set, and the
              // package is marked modified further down, so it keeps no link to the opened file's
              // path.
              if (!NeedsRenaming)
              {
                newPackage.LastKnownUserSetFileLocation = fileName;
              }
              else
              {
                newPackage.LastKnownUserSetFileLocation = "";
                newPackage.LastKnownFileLocation = "";
                newPackage.SaveNew = true;

              }
              // The scan uses a strict greater-than starting from DateTime.MinValue. For dates T1
              // < T2 = T3 it picks the T2 document, the first of the ties. With no root documents,
              // currentDocument stays null.
              DateTime latestModificationDate = DateTime.MinValue;
              IRootDocumentComm currentDocument = null;
              foreach (IRootDocumentComm document in newPackage.GetCommChildren<IRootDocumentComm>(false))
              {
                if (document.ModificationDate > latestModificationDate)
                {
                  latestModificationDate = document.ModificationDate;
                  currentDocument = document; // the last modified document
                }
              }

              // The package is set on both args.Context and the command's own CurrentContext
              // before activation. The document fields are set only when a root document was
              // found.
              args.Context.CurrentPackage = newPackage;
              CurrentContext.CurrentPackage = newPackage;
              newPackage.SetAsActivePackage(args.Context);

              if ((currentDocument != null))
              {
                ResultData = currentDocument.GUID;
                CurrentContext.CurrentDocument = currentDocument;
                CurrentContext.CurrentRootDocument = currentDocument;
                args.Context.CurrentDocument = currentDocument;
                args.Context.CurrentRootDocument = currentDocument;
              }
              if (NeedsRenaming == true)
              {
                newPackage.IsModified = true;
              }

              args.Context.CurrentApplication.Session.CurrentContext.CurrentPackage = newPackage; // This technically should be for other contexts too...but since the context is about to be removed just setting it for the stored context
              args.Context.CurrentApplication.Session.CurrentContext.CurrentDocument = currentDocument; // This technically should be for other contexts too...but since the context is about to be removed just setting it for the stored context
              args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument = currentDocument; // This technically should be for other contexts too...but since the context is about to be removed just setting it for the stored context

              // These lines repeat the args.Context assignments made after the session context.
              // Unlike the guarded block above, they also store a null document when the package
              // has no root documents.
              args.Context.CurrentPackage = newPackage;
              args.Context.CurrentDocument = currentDocument;
              args.Context.CurrentRootDocument = currentDocument;
            }
            else if (foundObject is IDocumentComm)
            {
              ((IDocumentComm)foundObject as IContainerComm).LoadCommAsChild(fileName, IgnoreParentInXML, args.Context);

              ResultData = ((IGuidComm)foundObject).GUID;
            }
            else if (foundObject is IGuidComm)
            {
              ((IGuidComm)foundObject as IContainerComm).LoadCommAsChild(fileName, IgnoreParentInXML, args.Context);
              ResultData = ((IGuidComm)foundObject).GUID;
            }
            else if (foundObject is IContainerComm)
            {
              (foundObject as IContainerComm).LoadCommAsChild(fileName, IgnoreParentInXML, args.Context);
              // For a container that matches none of the GUID interfaces above, ResultData is the
              // path string GuidPath builds from the object, not a single GUID.
              ResultData = new GuidPath(foundObject).GetPathFromLastGuid();
            }
            else
            {
              ICommBase newComm = CommFactory.LoadCommFromDisk(fileName, args.Context);
              IContainerComm newContainer = null;
              if (newComm is IContainerComm)
              {
                newContainer = newComm.AsContainer;
                if (IgnoreParentInXML)
                {
                  newComm = newContainer[0];
                  if (newComm is IContainerComm)
                  {
                    newContainer = newComm.AsContainer;
                  }
                }
              }

              ResultData = new GuidPath(foundObject).GetPathFromLastGuid();

            }

            // The folder is Sessions\AVZServer\<package name>_<process id> under the working
            // directory. For example, package Hall in process 4120 gives
            // ...\Sessions\AVZServer\Hall_4120, and it is deleted recursively before the server is
            // initialized.
            string workingDirectory = args.Context.CurrentApplication.GetWorkingDirectory(args.Context) + @"\Sessions";
            string backupPathname = System.IO.Path.Combine(workingDirectory, "AVZServer");
            // This needs a current package. The package branch has just set it; the other branches
            // use whatever package the context already holds.
            string name = args.Context.CurrentPackage.Name + "_{0}";
            string directory = System.IO.Path.Combine(backupPathname, string.Format(name, Process.GetCurrentProcess().Id.ToString()));
            var avzSeverPath = new DirectoryInfo(System.IO.Path.Combine(backupPathname, directory));
            if (avzSeverPath.Exists)
            {
              try
              {
                avzSeverPath.Delete(true);
              }
              catch (Exception ex)
              {
                // A failed delete is rethrown as a plain Exception that carries only the message.
                // The open stops before OpenEnd, and the finally block resumes snapshots.
                throw new Exception(ex.Message);
              }
            }
            // The server command runs with no sender and the same args, after the folder has been
            // cleared.
            new InitializeServerCommand().Run(null, args);


            PopReporter(args.Context);
            m_currentStatus = OpenStatus.OpenEnd;
            RaiseEvent(this, args.Context);
            fireEndLongOperationEvent(args.Context);

            args.Context.CurrentApplication.GetRecycleLibrary().ResumeTakingSnapShots(args.Context);
            completed = true;
            // Snapshots are cleared only when the match was a package itself. An application match
            // also loads a new package, but its snapshots are kept.
            if (foundObject is IPackageComm)
            {
              args.Context.CurrentApplication.GetRecycleLibrary().ClearAllSnapShots(args.Context);
            }
            m_currentStatus = OpenStatus.OpenSuccess;
            RaiseEvent(this, args.Context);
          }
        }

        // This reset runs on every path that neither returns early nor throws, including a
        // DataPath that matched zero or several objects.
        if ((SurfacePlot.getInstance != null))
        {
          SurfacePlot.getInstance = null;
        }

      }
      finally
      {
        if (!completed)
        {
          args.Context.CurrentApplication.GetRecycleLibrary().ResumeTakingSnapShots(args.Context);
        }
      }

    }

    #endregion Methods
  }
}
