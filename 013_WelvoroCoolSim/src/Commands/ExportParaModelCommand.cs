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
				string text = currentFile.FileLoadedFrom;
				if (string.Empty == text)
				{
					text = currentFile.LastKnownFileLocation;
				}
				if (string.Empty != text)
				{
					folderBrowserDialog.SelectedPath = System.IO.Path.GetDirectoryName(text);
				}
				if (folderBrowserDialog.ShowDialog() != System.Windows.Forms.DialogResult.OK)
				{
					return;
				}
				tempPath = folderBrowserDialog.SelectedPath;
				exportPath = string.Empty;
				bool flag = currentFile.GeneratePara(args.Context);
				if (flag)
				{
					string path = tempPath;
					char directorySeparatorChar = System.IO.Path.DirectorySeparatorChar;
					exportPath = path + directorySeparatorChar + "para.py";
					StringComm stringComm = (StringComm)currentFile.Remote["Generate Para Results"];
					if (stringComm == null)
					{
						flag = false;
					}
					else
					{
						writeStringToFile(exportPath, stringComm.Value);
					}
				}
				// The model is generated even when para.py failed, so a single run reports both
				// outcomes.
				bool flag2 = currentFile.GenerateModel(args.Context);
				if (flag2)
				{
					string path2 = tempPath;
					char directorySeparatorChar2 = System.IO.Path.DirectorySeparatorChar;
					// The model file is written with no extension.
					exportPath = path2 + directorySeparatorChar2 + "model";
					StringComm stringComm2 = (StringComm)currentFile.Remote["Generate Model Results"];
					if (stringComm2 == null)
					{
						flag2 = false;
					}
					else
					{
						writeStringToFile(exportPath, stringComm2.Value);
					}
				}
				if (flag && flag2)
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
					string text2 = "Export failed." + "\nCoolSim couldn't export ";
					// The text names whichever file failed: flag2 true means only para.py failed,
					// flag true means only the model failed, and both false names both.
					text2 = ((flag || flag2) ? (flag2 ? (text2 + "para.py.") : (text2 + "the model file.")) : (text2 + "para.py or the model files."));
					// ParaProblem is added only when para.py failed and it has text.
					if (!flag && !string.IsNullOrEmpty(currentFile.ParaProblem))
					{
						text2 = text2 + "\n\n" + currentFile.ParaProblem;
					}
					IStandardFormView newMessageDialog2 = Welvoro.Comm.Gui.Singletons.GuiSpecManager.Instance.GetNewMessageDialog(text2, "CoolSim", Welvoro.Comm.Gui.Interfaces.StandardFormType.Alert, Welvoro.Comm.Gui.Interfaces.StandardFormSizeType.Medium, Welvoro.Comm.Gui.Interfaces.StandardFormPositionType.ApplicationCentered, "");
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
