/*
 * Imports a legacy file into the current package and reports progress through status events. The
 * path comes from the sender or the event data, falling back to the command's own FileName. The
 * run is bracketed by long-operation start and end events, and the status is raised in the order
 * OpenStart, OpenEnd, Idle. The package is cleared before the legacy loader runs. On success the
 * root document becomes the package's current document, and its GUID is the command result.
 */
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.ViewSpecs;
using CoolSimLegacy.Utility;
using Welvoro.CoolSim;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using System.IO;
using Welvoro.Comm.Containers;
namespace Welvoro.CoolSimUtility
{
	public class DirectImportCommand : OpenCommand
	{
		public DirectImportCommand()
		{
			CommandKey = "DirectImportFile";
            m_currentStatus = OpenStatus.Idle;
		}
		/// <summary>
		/// The path is taken first from a file dialog sender. Otherwise it comes from a container's
		/// "FileName" property, then from args.Data["FileName"].
		/// </summary>
		protected override void run(ICommBase sender, CommandEventArgs args)
		{
            string fileName = FileName;
            string v = string.Empty;
            if (sender is FileDialogViewSpec)
            {
                v = ((FileDialogViewSpec)sender).FileName;
            }
            else
            {
                if (sender is IContainerComm)
                {
                    object v1 = ((IContainerComm)sender).GetPropertyOrAtomValue("FileName", false);
                    if (v1 != null)
                        v = v1.ToString();
                }
                // The event data is read only when the container gave no existing file, so an
                // existing container path wins.
                if (!File.Exists(v) && args.Data.ContainsKey("FileName"))
                    v = (string)args.Data["FileName"];
            }
            // A candidate that is not an existing file, such as an empty string, leaves the
            // command's FileName in use.
            if (File.Exists(v))
                fileName = v;
            fireStartLongOperationEvent(args.Context);
            Status = OpenStatus.OpenStart;
            RaiseEvent(this, args.Context);
            if (args.Context.CurrentApplication is CoolSimApplication)
            {
                CoolSimUtilityApp ap = (CoolSimUtilityApp) args.Context.CurrentApplication;
                if (ap.Session.CurrentContext.CurrentPackage != null)
                    ap.Session.CurrentContext.CurrentPackage.ClearAll();

                // The reporter is pushed only for the duration of the legacy load.
                PushReporter(args.Context);
                ap.FireLegacyLoader(fileName);
                PopReporter(args.Context);
                // If no root document was produced, ResultData is left unchanged.
                if (ap.Session.CurrentContext.CurrentRootDocument != null)
                {
                    ap.Session.CurrentContext.CurrentPackage.CurrentContext.CurrentDocument = ap.Session.CurrentContext.CurrentRootDocument;
                    ResultData = args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument.GUID;
                }
            }
            // These closing events are raised even when the application type check fails.
            Status = OpenStatus.OpenEnd;
            RaiseEvent(this, args.Context);
            Status = OpenStatus.Idle;
            RaiseEvent(this, args.Context);
            fireEndLongOperationEvent(args.Context);
 		}
	}
}
