/*
 * Exports the package's downloaded "Report" file group as one CoolSim Report (.csr) file at a path
 * the user picks. run raises the command's event, then either shows a no-report dialog or gets a
 * target from chooseTarget. It flattens the report tree into entries with gather and passes them,
 * with the CRAC failure-analysis flag, to CsrExport.Write. tell then reports the returned Result,
 * listing files that weren't copied and offering to show the saved file. The closing event is
 * raised at the end, but the cancel and save-error paths return before it.
 */
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.DataComms;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Commands
{
	public class ExportCSRCommand : ModelCommand
	{
		private const string Title = "Export CoolSim Report";

		public ExportCSRCommand()
		{
			base.CommandKey = "ExportCSR";
		}

		/// <summary>
		/// Supplies run's arguments: an event named "ExportCSRStatus" with the current context and
		/// an empty data dictionary.
		/// </summary>
		protected override CommandEventArgs getArgs(ICommContext context)
		{
			Dictionary<string, object> dataArgs = new Dictionary<string, object>();
			return new CommandEventArgs("ExportCSRStatus", this, CurrentContext, dataArgs);
		}

		protected override void run(ICommBase sender, CommandEventArgs args)
		{
			// This is the first of two raises; the second, at the end, is skipped by the cancel
			// and save-error returns below.
			RaiseEvent(this, args.Context);
			if (args.Context.CurrentApplication is CoolSimApplication)
			{
				CoolSimApplication app = (CoolSimApplication)args.Context.CurrentApplication;
				ApplicationViewSpec avp = (ApplicationViewSpec)app.AppSpec;
				CoolSimPackage package = (CoolSimPackage)app.CurrentContext.CurrentPackage;
				// A package without a "Report" child gives null here, which leads to the no-report
				// dialog.
				FileGroupingComm report = (FileGroupingComm)package.GetChildByName("Report");
				if (report == null)
				{
					IStandardFormView message = GuiSpecManager.Instance.GetNewMessageDialog("There's no report to export.\nRun the simulation and download its report first.", "CoolSim", StandardFormType.NoIcon, StandardFormSizeType.Medium, StandardFormPositionType.ApplicationCentered, "");
					message.FormButtonType = StandardFormButtonType.CloseOnly;
					avp.OpenDialog(message, args.Context);
					message.Activate(args.Context, false);
				}
				else
				{
					// Null means the save dialog was cancelled; nothing is written and the closing
					// event isn't raised.
					string target = chooseTarget(package);
					if (target == null)
					{
						return;
					}
					List<CsrExport.Entry> entries = new List<CsrExport.Entry>();
					// Starting with an empty prefix means top-level entries carry no leading
					// separator.
					gather(report, "", args.Context, entries);
					// Only this object's UseCracFailureAnalysis flag is passed on to the writer.
					CracFailureAnalysisComm analysis = (CracFailureAnalysisComm)package["CRAC Parameter Variation"];
					CsrExport.Result result;
					// Only IO and access errors are caught and shown here; any other exception
					// from Write leaves run unhandled.
					try
					{
						result = CsrExport.Write(entries, analysis.UseCracFailureAnalysis, target, null);
					}
					catch (Exception e) when (e is IOException || e is UnauthorizedAccessException)
					{
						DaylightMessageBox.Show("The CoolSim Report couldn't be saved.\n" + e.Message, "Export CoolSim Report", MessageBoxButtons.OK, MessageBoxIcon.Hand);
						return;
					}
					tell(result, target);
				}
			}
			RaiseEvent(this, args.Context);
		}

		/// <summary>
		/// Shows a save dialog filtered to .csr and prefilled with the package name plus ".csr",
		/// and returns the chosen path, or null on cancel. The dialog starts in the directory part
		/// of FileLoadedFrom, or of LastKnownFileLocation when FileLoadedFrom is null or empty; for
		/// example, C:\Sims\hall.csp starts it in C:\Sims.
		/// </summary>
		private static string chooseTarget(CoolSimPackage package)
		{
			string initialDirectory = package.FileLoadedFrom;
			if (string.IsNullOrEmpty(initialDirectory))
			{
				initialDirectory = package.LastKnownFileLocation;
			}
			SaveFileDialog dialog = new SaveFileDialog();
			dialog.Title = "Export CoolSim Report";
			dialog.Filter = "CoolSim Report (*.csr)|*.csr";
			dialog.DefaultExt = "csr";
			dialog.FileName = package.Name + ".csr";
			using (SaveFileDialog saveFileDialog = dialog)
			{
				if (!string.IsNullOrEmpty(initialDirectory))
				{
					saveFileDialog.InitialDirectory = System.IO.Path.GetDirectoryName(initialDirectory);
				}
				return (saveFileDialog.ShowDialog() != DialogResult.OK) ? null : saveFileDialog.FileName;
			}
		}

		/// <summary>
		/// Appends entries in child order, depth-first. A sub-group adds an entry with only Path
		/// set (prefix plus its segment), and its contents follow under that path plus a backslash.
		/// A FileComm adds prefix plus its Value, with Source set to its FullPath. Any other child
		/// is skipped. For example, a file "a.html" inside a top-level sub-group with segment "img"
		/// gives the entries "img" and then "img\a.html".
		/// </summary>
		private static void gather(IFileGroupingComm group, string prefix, ICommContext context, List<CsrExport.Entry> entries)
		{
			foreach (ICommBase current in group.Children)
			{
				if (current is IFileGroupingComm subGroup)
				{
					string subPrefix = prefix + subGroup.GetSegment(context);
					entries.Add(new CsrExport.Entry
					{
						Path = subPrefix
					});
					gather(subGroup, subPrefix + "\\", context, entries);
					continue;
				}
				if (!(current is FileComm file))
				{
					continue;
				}
				entries.Add(new CsrExport.Entry
				{
					Path = prefix + file.Value,
					Source = file.FullPath
				});
			}
		}

		/// <summary>
		/// Reports what Write did. An unwritten result gets a warning and stops there. Otherwise a
		/// Yes/No box, defaulting to No, offers to reveal the file.
		/// </summary>
		private static void tell(CsrExport.Result result, string target)
		{
			if (!result.Written)
			{
				DaylightMessageBox.Show("Nothing was exported.\nNone of this report's files are left in the session, so no CoolSim Report was saved. Download the report again, then export it.", "Export CoolSim Report", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
				return;
			}
			string show = "Show it in File Explorer?";
			DialogResult answer;
			if (result.NotCopied.Count > 0)
			{
				int count = result.NotCopied.Count;
				// At most eight names are listed: with 11 missing, the first 8 are shown, then
				// "and 3 more". GetRange returns a new list, so the added line leaves
				// result.NotCopied unchanged.
				List<string> preview = result.NotCopied.GetRange(0, Math.Min(count, 8));
				if (count > preview.Count)
				{
					preview.Add("and " + (count - preview.Count) + " more");
				}
				answer = DaylightMessageBox.Show("Saved without " + count + ((count == 1) ? " report file" : " report files") + "\n" + target + "\n\n" + ((count == 1) ? "This file is" : "These files are") + " missing from the session, so the CoolSim Report doesn't have " + ((count == 1) ? "it" : "them") + ":\n" + string.Join("\n", preview) + "\n\nDownload the report again for a complete export. " + show, "Export CoolSim Report", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2);
			}
			else
			{
				// With nothing missing and the DontShow setting on, no success box appears at all.
				if (Properties.Settings.Default.DontShow)
				{
					return;
				}
				answer = DaylightMessageBox.Show("CoolSim Report saved\n" + target + "\n\n" + show, "Export CoolSim Report", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button2);
			}
			if (answer == DialogResult.Yes)
			{
				if (Environment.OSVersion.Platform == PlatformID.Unix)
				{
					// Elsewhere than Windows the desktop's opener shows the folder.
					Welvoro.Comm.Utils.FileUtilities.OpenWithDesktop(System.IO.Path.GetDirectoryName(target));
				}
				else
				{
					// The /select switch opens Explorer with the file highlighted; the path is
					// quoted so that spaces in it don't split the argument.
					Process.Start("explorer.exe", "/select,\"" + target + "\"");
				}
			}
		}
	}
}
