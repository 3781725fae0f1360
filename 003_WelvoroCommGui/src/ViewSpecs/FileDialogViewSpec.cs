/*
 * Wraps a file or folder dialog as a string view spec. Activation builds the control on first use,
 * defaults the folder to the application's working directory and activates the control element. It
 * records whether that activation was cancelled and, if not, fires a command event chosen by the
 * dialog type, carrying the file name or folder, the data path and, for save and export, the
 * chosen extension. HandleCommandEvent passes an incoming command to the base only when its name
 * matches this dialog's type. The state properties hold the dialog's inputs and results between
 * activations.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	public class FileDialogViewSpec: StringViewSpec
	{
		string m_filename;
		string m_folderPath;
		string m_filter;
		string m_chosenExt;
		/// <summary>
		/// Stays false until an activation reports a cancel.
		/// </summary>
		bool m_lastWasCancelled = false;

		[StateProperty(FieldTypes.Text)]
		public string Filter
		{
			get { return m_filter; }
			set { m_filter = value; }
		}

		[StateProperty(FieldTypes.Text)]
		public string FileName
		{
			get { return m_filename; }
			set { m_filename = value; }
		}

		[StateProperty(FieldTypes.Text)]
		public string ChosenExt
		{
			get { return m_chosenExt; }
			set { m_chosenExt = value; }
		}

		[StateProperty(FieldTypes.Text)]
		public string FolderPath
		{
			get { return m_folderPath; }
			set { m_folderPath = value; }
		}

		/// <summary>
		/// Dialogs start as OpenFile unless a caller sets another type.
		/// </summary>
		FileDialogType m_dialogType = FileDialogType.OpenFile;
		[StateProperty(FieldTypes.Text)]
		public FileDialogType DialogType
		{
			get { return m_dialogType; }
			set { m_dialogType = value; }
		}

		[StateProperty(FieldTypes.Boolean)]
		public virtual bool LastWasCancelled
		{
		 	get { return m_lastWasCancelled; }
		 	set { m_lastWasCancelled = value; }
		}

		public FileDialogViewSpec()
		{
			m_type = ControlTypes.FileDialog;
			Name = "FileDialog";
		}

        protected override bool activate(ICommContext context)
        {
			// The build-to-layout sequence runs only while no control proxy exists, so the first
			// activation creates and fills the control and later activations reuse it.
			if (ControlProxy == null)
			{
		    	BuildSpec(context, true);
		    	InitializeSpec(context, true);
		    	UpdateSpec(context, true);
		    	Rebuild(context, true);
		    	InitializeControl(context, true);
		    	Reset(context, true);
		    	RefreshValues(context, true);
		    	PerformLayout(context, true);
			}

			// A null or empty folder is replaced with the working directory before the element is
			// activated, so it has a starting folder.
			if (String.IsNullOrEmpty(FolderPath))
				FolderPath = context.CurrentApplication.GetWorkingDirectory(context);

			// If the build still produced no proxy, no event fires and activation reports true.
			if (ControlProxy != null)
			{
				// ActivateElement returning false counts as a cancel; the flag is kept for
				// callers, and activation returns false without firing an event.
				LastWasCancelled = !ControlProxy.ActivateElement();

            	if (LastWasCancelled)
                	return false;

				// ImportFile shares the OpenFile event; a dialog type with no branch here fires
				// nothing but still returns true.
				if (DialogType == FileDialogType.OpenFile || DialogType == FileDialogType.ImportFile)
					FireOpenFile(true);
				else if (DialogType == FileDialogType.OpenFolder)
					FireOpenFolder(true);
				else if (DialogType == FileDialogType.SaveFile)
					FireSaveFile(true);
				else if (DialogType == FileDialogType.ExportFile)
					FireExportFile(true);
			}

            return true;
        }

		/// <summary>
		/// ExportObject reaches the base for both SaveFile and ExportFile dialogs. SaveFile reaches
		/// it only for SaveFile dialogs, and OpenFile and OpenFolder only for their own types. Any
		/// other pairing is not forwarded at all.
		/// </summary>
		public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
		{
			if (args.CommandName == "SaveFile" ||args.CommandName == "ExportObject")
			{
				if (DialogType == FileDialogType.SaveFile)
				{	
					// Handle cases where "save file" or "save object".
					base.HandleCommandEvent(sender, args);
					return;
				}
			}

			if (args.CommandName == "OpenFile")
			{
				if (DialogType == FileDialogType.OpenFile)
				{
					// Handle cases where "open file"
					base.HandleCommandEvent(sender, args);
					return;
				}
			}

			if (args.CommandName == "OpenFolder")
			{
				if (DialogType == FileDialogType.OpenFolder)
				{	
					// Handle cases where "chose directory".
					base.HandleCommandEvent(sender, args);
					return;
				}
			}

			if (args.CommandName == "ExportObject")
			{
				if (DialogType == FileDialogType.ExportFile)
				{
					// Handle cases where "export object".
					base.HandleCommandEvent(sender, args);
				}
			}
		}

		/// <summary>
		/// The cancel event carries only the dialog type; fireEvent is passed through to FireEvent
		/// unchanged.
		/// </summary>
		public virtual void FireFileOperationCancelled(bool fireEvent)
		{
			var argsDict = new Dictionary<string, object>();
			argsDict["DialogType"] = DialogType;

			CommandEventArgs cea = new CommandEventArgs("FileOperationCancelled", this, this.CurrentContext, argsDict);
            FireEvent(cea, fireEvent);
		}

		public virtual void FireOpenFile(bool fireEvent)
		{
			var argsDict = new Dictionary<string, object>();

			argsDict["FileName"] = FileName;
			argsDict["DataPath"] = DataPath;

			CommandEventArgs cea = new CommandEventArgs("OpenFile", this, this.CurrentContext, argsDict);
            FireEvent(cea, fireEvent);
		}

		public virtual void FireOpenFolder(bool fireEvent)
		{
			var argsDict = new Dictionary<string, object>();

			// The folder event stores the folder path under the key FolderName rather than
			// FileName.
			argsDict["FolderName"] = FolderPath;
			argsDict["DataPath"] = DataPath;

			CommandEventArgs cea = new CommandEventArgs("OpenFolder", this, this.CurrentContext, argsDict);
            FireEvent(cea, fireEvent);
		}

		/// <summary>
		/// Save and export events add ChosenExt to the name and data path, which the open events
		/// omit.
		/// </summary>
		public virtual void FireSaveFile(bool fireEvent)
		{
			var argsDict = new Dictionary<string, object>();

			argsDict["FileName"] = FileName;
			argsDict["DataPath"] = DataPath;
			argsDict["ChosenExt"] = ChosenExt;

			CommandEventArgs cea = new CommandEventArgs("SaveFile", this, this.CurrentContext, argsDict);
            FireEvent(cea, fireEvent);
		}

		public virtual void FireExportFile(bool fireEvent)
		{
			var argsDict = new Dictionary<string, object>();

			argsDict["FileName"] = FileName;
			argsDict["DataPath"] = DataPath;
			argsDict["ChosenExt"] = ChosenExt;

			CommandEventArgs cea = new CommandEventArgs("ExportFile", this, this.CurrentContext, argsDict);
            FireEvent(cea, fireEvent);
		}
	}
}
