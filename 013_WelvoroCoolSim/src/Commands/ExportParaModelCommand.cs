using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using System.Collections.Generic;
using System.Text;

namespace Welvoro.CoolSim.Commands
{
	/// <summary>
	/// Generates para.py and a file named "model", each from its own remote result, and writes both
	/// into a folder the user picks.
	/// </summary>
	public class ExportParaModelCommand : Welvoro.Comm.Commands.ModelCommand
	{
		public ExportParaModelCommand()
		{
			base.CommandKey = "ExportParaModel";
		}

		public void writeStringToFile(string filename, string data)
		{
			Encoding asciiEncoding = Encoding.GetEncoding("us-ascii", new EncoderReplacementFallback(string.Empty), new DecoderExceptionFallback());
			asciiEncoding.GetBytes(data);
			System.IO.File.WriteAllBytes(filename, asciiEncoding.GetBytes(data));
		}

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
				tempPath = folderBrowserDialog.SelectedPath;
				exportPath = string.Empty;
				bool paraExported = currentFile.GeneratePara(args.Context);
				if (paraExported)
				{
					exportPath = tempPath + System.IO.Path.DirectorySeparatorChar + "para.py";
					StringComm stringComm = (StringComm)currentFile.Remote["Generate Para Results"];
					if (stringComm == null)
					{
						paraExported = false;
					}
					else
					{
						writeStringToFile(exportPath, stringComm.Value);
					}
				}
				// The model is generated even when para.py failed, so a single run reports both
				// outcomes.
				bool modelExported = currentFile.GenerateModel(args.Context);
				if (modelExported)
				{
					// The model file is written with no extension.
					exportPath = tempPath + System.IO.Path.DirectorySeparatorChar + "model";
					StringComm stringComm2 = (StringComm)currentFile.Remote["Generate Model Results"];
					if (stringComm2 == null)
					{
						modelExported = false;
					}
					else
					{
						writeStringToFile(exportPath, stringComm2.Value);
					}
				}
				if (paraExported && modelExported)
				{
					IStandardFormView newMessageDialog = Welvoro.Comm.Gui.Singletons.GuiSpecManager.Instance.GetNewMessageDialog("Exported the model and para.py." + "\nSaved to:\n" + tempPath, "CoolSim", Welvoro.Comm.Gui.Interfaces.StandardFormType.NoIcon, Welvoro.Comm.Gui.Interfaces.StandardFormSizeType.Medium, Welvoro.Comm.Gui.Interfaces.StandardFormPositionType.ApplicationCentered, "");
					newMessageDialog.FormButtonType = Welvoro.Comm.Gui.Interfaces.StandardFormButtonType.CloseOnly;
					newMessageDialog.IsModal = false;
					newMessageDialog.Visible = true;
					applicationViewSpec.OpenDialog(newMessageDialog, args.Context);
					newMessageDialog.Activate(args.Context, false);
				}
				else
				{
					string message = "Export failed." + "\nCoolSim couldn't export ";
					// The message names whichever file failed: modelExported true means only para.py
					// failed, paraExported true means only the model failed, and both false names both.
					message = ((paraExported || modelExported) ? (modelExported ? (message + "para.py.") : (message + "the model file.")) : (message + "para.py or the model files."));
					// ParaProblem is added only when para.py failed and it has text.
					if (!paraExported && !string.IsNullOrEmpty(currentFile.ParaProblem))
					{
						message = message + "\n\n" + currentFile.ParaProblem;
					}
					IStandardFormView newMessageDialog2 = Welvoro.Comm.Gui.Singletons.GuiSpecManager.Instance.GetNewMessageDialog(message, "CoolSim", Welvoro.Comm.Gui.Interfaces.StandardFormType.Alert, Welvoro.Comm.Gui.Interfaces.StandardFormSizeType.Medium, Welvoro.Comm.Gui.Interfaces.StandardFormPositionType.ApplicationCentered, "");
					newMessageDialog2.FormButtonType = Welvoro.Comm.Gui.Interfaces.StandardFormButtonType.CloseOnly;
					newMessageDialog2.IsModal = false;
					newMessageDialog2.Visible = true;
					applicationViewSpec.OpenDialog(newMessageDialog2, args.Context);
					newMessageDialog2.Activate(args.Context, false);
				}
				// On this path the event is raised twice at the end.
				RaiseEvent(this, args.Context);
			}
			base.RaiseEvent(this, args.Context);
		}
	}
}
