/*
 * Generates two files for the package into a folder the user picks: para.py from GeneratePara and
 * a file named model from GenerateModel. After each generator succeeds, its text is read from the
 * matching remote results entry and written with writeStringToFile; a missing entry counts as a
 * failure. A non-modal dialog reports success only when both files were written. Otherwise it
 * names what failed and, when para.py failed, adds the package's ParaProblem text.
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
	public class ExportParaModelCommand : Welvoro.Comm.Commands.ModelCommand
	{
		public ExportParaModelCommand()
		{
			base.CommandKey = "ExportParaModel";
		}

		/// <summary>
		/// Writes data as ASCII bytes, dropping each non-ASCII character because the replacement
		/// string is empty, and overwrites any existing file at filename.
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
					// Cancelling returns before either generator runs and without raising the
					// closing event.
					return;
				}
				tempPath = folderBrowserDialog.SelectedPath;
				exportPath = string.Empty;
				// The para script is generated first; its success decides whether para.py is
				// written and how the failure message reads.
				bool paraExported = currentFile.GeneratePara(args.Context);
				if (paraExported)
				{
					// For example, choosing D:\Out gives D:\Out\para.py.
					exportPath = tempPath + System.IO.Path.DirectorySeparatorChar + "para.py";
					StringComm paraResults = (StringComm)currentFile.Remote["Generate Para Results"];
					if (paraResults == null)
					{
						paraExported = false;
					}
					else
					{
						writeStringToFile(exportPath, paraResults.Value);
					}
				}
				// This runs whatever paraExported holds, so one file can be written while the
				// other fails.
				bool modelExported = currentFile.GenerateModel(args.Context);
				if (modelExported)
				{
					// The model file has no extension, and exportPath is reused, so afterwards it
					// holds this path rather than para.py's.
					exportPath = tempPath + System.IO.Path.DirectorySeparatorChar + "model";
					StringComm modelResults = (StringComm)currentFile.Remote["Generate Model Results"];
					if (modelResults == null)
					{
						modelExported = false;
					}
					else
					{
						writeStringToFile(exportPath, modelResults.Value);
					}
				}
				if (paraExported && modelExported)
				{
					IStandardFormView exportedDialog = Welvoro.Comm.Gui.Singletons.GuiSpecManager.Instance.GetNewMessageDialog("Exported the model and para.py." + "\nSaved to:\n" + tempPath, "CoolSim", Welvoro.Comm.Gui.Interfaces.StandardFormType.NoIcon, Welvoro.Comm.Gui.Interfaces.StandardFormSizeType.Medium, Welvoro.Comm.Gui.Interfaces.StandardFormPositionType.ApplicationCentered, "");
					exportedDialog.FormButtonType = Welvoro.Comm.Gui.Interfaces.StandardFormButtonType.CloseOnly;
					exportedDialog.IsModal = false;
					exportedDialog.Visible = true;
					applicationViewSpec.OpenDialog(exportedDialog, args.Context);
					exportedDialog.Activate(args.Context, false);
				}
				else
				{
					string message = "Export failed." + "\nCoolSim couldn't export ";
					// The message names whichever file failed: modelExported true means only para.py
					// failed, paraExported true means only the model failed, and both false names both.
					message = ((paraExported || modelExported) ? (modelExported ? (message + "para.py.") : (message + "the model file.")) : (message + "para.py or the model files."));
					// ParaProblem is appended only when para.py failed and the package has text
					// for the problem.
					if (!paraExported && !string.IsNullOrEmpty(currentFile.ParaProblem))
					{
						message = message + "\n\n" + currentFile.ParaProblem;
					}
					IStandardFormView failedDialog = Welvoro.Comm.Gui.Singletons.GuiSpecManager.Instance.GetNewMessageDialog(message, "CoolSim", Welvoro.Comm.Gui.Interfaces.StandardFormType.Alert, Welvoro.Comm.Gui.Interfaces.StandardFormSizeType.Medium, Welvoro.Comm.Gui.Interfaces.StandardFormPositionType.ApplicationCentered, "");
					failedDialog.FormButtonType = Welvoro.Comm.Gui.Interfaces.StandardFormButtonType.CloseOnly;
					failedDialog.IsModal = false;
					failedDialog.Visible = true;
					applicationViewSpec.OpenDialog(failedDialog, args.Context);
					failedDialog.Activate(args.Context, false);
				}
				RaiseEvent(this, args.Context);
			}
			base.RaiseEvent(this, args.Context);
		}
	}
}
