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
	/// Generates the energy parameter script on the remote side and writes it as EP_para.py into a
	/// folder the user picks.
	/// </summary>
	public class ExportEnergyParaCommand : Welvoro.Comm.Commands.ModelCommand
	{
		public ExportEnergyParaCommand()
		{
			base.CommandKey = "ExportEnergyPara";
		}

		/// <summary>
		/// Characters outside ASCII are dropped, not replaced with "?", because the replacement
		/// fallback is an empty string. An existing file is overwritten.
		/// </summary>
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
				// This temp folder is used only until the user picks a folder, which replaces it.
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
				// Only an empty string falls back to the last known location; a null
				// FileLoadedFrom is passed on unchanged.
				if (string.Empty == text)
				{
					text = currentFile.LastKnownFileLocation;
				}
				if (string.Empty != text)
				{
					// The dialog starts in the folder holding the package file.
					folderBrowserDialog.SelectedPath = System.IO.Path.GetDirectoryName(text);
				}
				if (folderBrowserDialog.ShowDialog() != System.Windows.Forms.DialogResult.OK)
				{
					return;
				}
				tempPath = folderBrowserDialog.SelectedPath;
				exportPath = string.Empty;
				// Generation must succeed and leave a "Generate Energy Para Results" value; if
				// either is missing, flag is false and no file is written.
				bool flag = currentFile.GenerateEnergyPara(args.Context);
				if (flag)
				{
					string path = tempPath;
					char directorySeparatorChar = System.IO.Path.DirectorySeparatorChar;
					exportPath = path + directorySeparatorChar + "EP_para.py";
					StringComm stringComm = (StringComm)currentFile.Remote["Generate Energy Para Results"];
					if (stringComm == null)
					{
						flag = false;
					}
					else
					{
						writeStringToFile(exportPath, stringComm.Value);
					}
				}
				if (flag)
				{
					IStandardFormView newMessageDialog = Welvoro.Comm.Gui.Singletons.GuiSpecManager.Instance.GetNewMessageDialog("Exported EP_para.py." + "\nSaved to:\n" + tempPath, "CoolSim", Welvoro.Comm.Gui.Interfaces.StandardFormType.NoIcon, Welvoro.Comm.Gui.Interfaces.StandardFormSizeType.Medium, Welvoro.Comm.Gui.Interfaces.StandardFormPositionType.ApplicationCentered, "");
					newMessageDialog.FormButtonType = Welvoro.Comm.Gui.Interfaces.StandardFormButtonType.CloseOnly;
					// The message is non-modal, so the user can keep working while it is open.
					newMessageDialog.IsModal = false;
					newMessageDialog.Visible = true;
					applicationViewSpec.OpenDialog(newMessageDialog, args.Context);
					newMessageDialog.Activate(args.Context, false);
				}
				else
				{
					string text2 = "Export failed." + "\nCoolSim couldn't export ";
					bool flag2 = false;
					// By this point flag is always false, so the first branch always runs and the
					// second never adds text.
					if (!flag)
					{
						text2 += "EP_para.py.";
						flag2 = true;
					}
					if (!flag && !flag2)
					{
						text2 += "EP_para.py.";
					}
					IStandardFormView newMessageDialog2 = Welvoro.Comm.Gui.Singletons.GuiSpecManager.Instance.GetNewMessageDialog(text2, "CoolSim", Welvoro.Comm.Gui.Interfaces.StandardFormType.Alert, Welvoro.Comm.Gui.Interfaces.StandardFormSizeType.Medium, Welvoro.Comm.Gui.Interfaces.StandardFormPositionType.ApplicationCentered, "");
					newMessageDialog2.FormButtonType = Welvoro.Comm.Gui.Interfaces.StandardFormButtonType.CloseOnly;
					newMessageDialog2.IsModal = false;
					newMessageDialog2.Visible = true;
					applicationViewSpec.OpenDialog(newMessageDialog2, args.Context);
					newMessageDialog2.Activate(args.Context, false);
				}
			}
			base.RaiseEvent(this, args.Context);
		}
	}
}
