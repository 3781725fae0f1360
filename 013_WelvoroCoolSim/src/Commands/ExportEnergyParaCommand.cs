/*
 * Generates the package's energy parameter script and saves it as EP_para.py in a folder the user
 * picks. run asks for the folder and calls GenerateEnergyPara on the package. It then reads the
 * text left under the "Generate Energy Para Results" remote entry and writes it through
 * writeStringToFile. A non-modal dialog reports success, naming the folder, or failure. The
 * command event is raised before the work and at the end, except when the folder dialog is
 * cancelled.
 */
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using System.Collections.Generic;
using System.Text;

namespace Welvoro.CoolSim.Commands
{
	public class ExportEnergyParaCommand : Welvoro.Comm.Commands.ModelCommand
	{
		public ExportEnergyParaCommand()
		{
			base.CommandKey = "ExportEnergyPara";
		}

		/// <summary>
		/// Encodes data as US-ASCII with an empty replacement string, so any non-ASCII character is
		/// dropped rather than replaced, then overwrites filename with the bytes. For example, "25
		/// °C" is written as "25 C".
		/// </summary>
		public void writeStringToFile(string filename, string data)
		{
			Encoding asciiEncoding = Encoding.GetEncoding("us-ascii", new EncoderReplacementFallback(string.Empty), new DecoderExceptionFallback());
			asciiEncoding.GetBytes(data);
			System.IO.File.WriteAllBytes(filename, asciiEncoding.GetBytes(data));
		}

		/// <summary>
		/// The event is named "JobStatusEvent" and carries the current context and an empty data
		/// dictionary.
		/// </summary>
		protected override Welvoro.Comm.Commands.CommandEventArgs getArgs(Welvoro.Comm.Context.ICommContext context)
		{
			Dictionary<string, object> dataArgs = new Dictionary<string, object>();
			return new Welvoro.Comm.Commands.CommandEventArgs(@"JobStatusEvent", this, base.CurrentContext, dataArgs);
		}

		protected override void run(Welvoro.Comm.Base.ICommBase sender, Welvoro.Comm.Commands.CommandEventArgs args)
		{
			string exportPath = string.Empty;
			base.RaiseEvent(this, args.Context);
			if (args.Context.CurrentApplication is CoolSimApplication)
			{
				CoolSimApplication coolSimApplication = (CoolSimApplication)args.Context.CurrentApplication;
				DocumentComm documentComm = (DocumentComm)coolSimApplication.CurrentContext.CurrentRootDocument;
				CoolSimPackage currentFile = (CoolSimPackage)coolSimApplication.CurrentContext.CurrentPackage;
				// This starts as the system temp folder but is replaced by the chosen folder
				// before any file is written.
				string tempPath = System.IO.Path.GetTempPath();
				if (!System.IO.Directory.Exists(tempPath))
				{
					System.IO.Directory.CreateDirectory(tempPath);
				}
				ApplicationViewSpec applicationViewSpec = (ApplicationViewSpec)coolSimApplication.AppSpec;
				FileDialogViewSpec fileDialogViewSpec = new FileDialogViewSpec();
				System.Windows.Forms.FolderBrowserDialog folderBrowserDialog = new System.Windows.Forms.FolderBrowserDialog();
				folderBrowserDialog.Description = "Choose folder for export.";
				// The folder dialog opens in the directory of FileLoadedFrom, or of
				// LastKnownFileLocation when FileLoadedFrom is an empty string.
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
					// Cancelling returns before generation and without raising the closing event.
					return;
				}
				tempPath = folderBrowserDialog.SelectedPath;
				exportPath = string.Empty;
				// Generation must succeed and leave a "Generate Energy Para Results" value; if
				// either is missing, exported is false and no file is written.
				bool exported = currentFile.GenerateEnergyPara(args.Context);
				if (exported)
				{
					// This is the chosen folder, a separator and the fixed name, for example
					// D:\Out\EP_para.py; an existing file there is overwritten.
					exportPath = tempPath + System.IO.Path.DirectorySeparatorChar + "EP_para.py";
					StringComm energyParaResults = (StringComm)currentFile.Remote["Generate Energy Para Results"];
					if (energyParaResults == null)
					{
						exported = false;
					}
					else
					{
						writeStringToFile(exportPath, energyParaResults.Value);
					}
				}
				if (exported)
				{
					// The success dialog is non-modal and shows the folder, not the full file
					// path.
					IStandardFormView exportedDialog = Welvoro.Comm.Gui.Singletons.GuiSpecManager.Instance.GetNewMessageDialog("Exported EP_para.py." + "\nSaved to:\n" + tempPath, "CoolSim", Welvoro.Comm.Gui.Interfaces.StandardFormType.NoIcon, Welvoro.Comm.Gui.Interfaces.StandardFormSizeType.Medium, Welvoro.Comm.Gui.Interfaces.StandardFormPositionType.ApplicationCentered, "");
					exportedDialog.FormButtonType = Welvoro.Comm.Gui.Interfaces.StandardFormButtonType.CloseOnly;
					exportedDialog.IsModal = false;
					exportedDialog.Visible = true;
					applicationViewSpec.OpenDialog(exportedDialog, args.Context);
					exportedDialog.Activate(args.Context, false);
				}
				else
				{
					string message = "Export failed." + "\nCoolSim couldn't export ";
					bool named = false;
					// By this point exported is always false, so the first branch always runs and the
					// second never adds text.
					if (!exported)
					{
						message += "EP_para.py.";
						named = true;
					}
					if (!exported && !named)
					{
						message += "EP_para.py.";
					}
					IStandardFormView failedDialog = Welvoro.Comm.Gui.Singletons.GuiSpecManager.Instance.GetNewMessageDialog(message, "CoolSim", Welvoro.Comm.Gui.Interfaces.StandardFormType.Alert, Welvoro.Comm.Gui.Interfaces.StandardFormSizeType.Medium, Welvoro.Comm.Gui.Interfaces.StandardFormPositionType.ApplicationCentered, "");
					failedDialog.FormButtonType = Welvoro.Comm.Gui.Interfaces.StandardFormButtonType.CloseOnly;
					failedDialog.IsModal = false;
					failedDialog.Visible = true;
					applicationViewSpec.OpenDialog(failedDialog, args.Context);
					failedDialog.Activate(args.Context, false);
				}
			}
			base.RaiseEvent(this, args.Context);
		}
	}
}
