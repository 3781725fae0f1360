/*
 * Copies the package's "Report" file group to disk as a folder tree, named after the package,
 * inside a folder the user picks. It then opens the copied data_center_report.html with the
 * desktop's default program. recursivelyCopy mirrors sub-groups as sub-folders and copies files
 * over existing ones, returning whether the copy completed. With no report, or after a failed
 * copy, a message dialog is shown instead.
 */
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Commands
{
	public class ExportReportCommand : Welvoro.Comm.Commands.ModelCommand
	{
		public ExportReportCommand()
		{
			base.CommandKey = "ExportReport";
		}

		protected override Welvoro.Comm.Commands.CommandEventArgs getArgs(Welvoro.Comm.Context.ICommContext context)
		{
			Dictionary<string, object> dataArgs = new Dictionary<string, object>();
			return new Welvoro.Comm.Commands.CommandEventArgs(@"ExportReportStatus", this, base.CurrentContext, dataArgs);
		}

		protected override void run(Welvoro.Comm.Base.ICommBase sender, Welvoro.Comm.Commands.CommandEventArgs args)
		{
			base.RaiseEvent(this, args.Context);
			if (args.Context.CurrentApplication is CoolSimApplication)
			{
				CoolSimApplication coolSimApplication = (CoolSimApplication)args.Context.CurrentApplication;
				ApplicationViewSpec applicationViewSpec = (ApplicationViewSpec)coolSimApplication.AppSpec;
				CoolSimPackage currentFile = (CoolSimPackage)coolSimApplication.CurrentContext.CurrentPackage;
				string name = currentFile.Name;
				FileGroupingComm fileGroupingComm = (FileGroupingComm)currentFile.GetChildByName("Report");
				if (fileGroupingComm == null)
				{
					IStandardFormView noReportDialog = Welvoro.Comm.Gui.Singletons.GuiSpecManager.Instance.GetNewMessageDialog("There's no report to export.\nRun the simulation and download its report first.", "CoolSim", StandardFormType.NoIcon, StandardFormSizeType.Medium, StandardFormPositionType.ApplicationCentered, "");
					noReportDialog.FormButtonType = StandardFormButtonType.CloseOnly;
					applicationViewSpec.OpenDialog(noReportDialog, args.Context);
					noReportDialog.Activate(args.Context, false);
				}
				else
				{
					// These two values and the dialog spec below are never used; the folder comes
					// from the browser dialog.
					string tempPath = System.IO.Path.GetTempPath();
					FileDialogViewSpec fileDialogViewSpec = new FileDialogViewSpec();
					FolderBrowserDialog folderBrowserDialog = new FolderBrowserDialog();
					folderBrowserDialog.Description = "Choose folder for export.";
					string fileLocation = currentFile.FileLoadedFrom;
					if (string.Empty == fileLocation)
					{
						fileLocation = currentFile.LastKnownFileLocation;
					}
					if (string.Empty != fileLocation)
					{
						folderBrowserDialog.SelectedPath = System.IO.Path.GetDirectoryName(fileLocation);
					}
					if (folderBrowserDialog.ShowDialog() != System.Windows.Forms.DialogResult.OK)
					{
						return;
					}
					// For example, choosing D:\Out for a package named Hall2 exports into
					// D:\Out\Hall2.
					string exportFolder = System.IO.Path.Combine(folderBrowserDialog.SelectedPath, name);
					// A failure to create the folder is ignored here; with the folder missing, the
					// first file copy throws and the failure dialog is shown.
					if (!Directory.Exists(exportFolder))
					{
						try
						{
							Directory.CreateDirectory(exportFolder);
						}
						catch
						{
						}
					}
					// The report page is opened only after a copy that returned true; its name is
					// fixed.
					if (recursivelyCopy(fileGroupingComm, exportFolder, args.Context))
					{
						Welvoro.Comm.Utils.FileUtilities.OpenWithDesktop(exportFolder + System.IO.Path.DirectorySeparatorChar + "data_center_report.html");
					}
					else
					{
						IStandardFormView failedDialog = Welvoro.Comm.Gui.Singletons.GuiSpecManager.Instance.GetNewMessageDialog("The report couldn't be exported.", "CoolSim", StandardFormType.NoIcon, StandardFormSizeType.Medium, StandardFormPositionType.ApplicationCentered, "");
						failedDialog.FormButtonType = StandardFormButtonType.CloseOnly;
						applicationViewSpec.OpenDialog(failedDialog, args.Context);
					}
				}
			}
			base.RaiseEvent(this, args.Context);
		}

		/// <summary>
		/// Walks reportGroup's children in order. A sub-group becomes a sub-folder named by its
		/// segment and is copied into. Every other child is taken as a FileComm whose FullPath is
		/// copied to fullPath under its Value as the file name. An exception at this level ends
		/// this level's loop and returns false; files already copied stay on disk.
		/// </summary>
		private bool recursivelyCopy(IFileGroupingComm reportGroup, string fullPath, Welvoro.Comm.Context.ICommContext context)
		{
			try
			{
				foreach (ICommBase child in reportGroup.Children)
				{
					if (child is IFileGroupingComm subReportGroup)
					{
						string subFolder = System.IO.Path.Combine(fullPath, ((FileGroupingComm)subReportGroup).GetSegment(context));
						if (!Directory.Exists(subFolder))
						{
							try
							{
								Directory.CreateDirectory(subFolder);
							}
							catch
							{
							}
						}
						recursivelyCopy(subReportGroup, subFolder, context);
						continue;
					}
					string sourcePath = ((FileComm)child).FullPath;
					// For example, fullPath D:\Out\Hall2\img and Value chart.png give
					// D:\Out\Hall2\img\chart.png.
					string destFileName = fullPath + System.IO.Path.DirectorySeparatorChar + ((AtomComm<string>)(FileComm)child).Value;
					File.Copy(sourcePath, destFileName, overwrite: true);
				}
				return true;
			}
			catch
			{
				return false;
			}
		}
	}
}
