/*
 * A text-box-and-button spec for picking a file or folder path. The constructor adds its own
 * FileComm child named LocalFileInfo and sets DataPath to that name. Rebuild adds a child
 * FileDialogViewSpec whose dialog type follows FileViewType. A Checked command from this spec
 * activates that dialog and copies the chosen path into the control. refreshValues reads a
 * FileComm or a full-path StringComm from the data into FilePath and FileName and seeds the dialog
 * and control. applyValues reads the dialog's folder and name back into the file info, the string
 * data and an optional setup-aid buddy. The command, refresh and apply paths all dereference
 * m_fileDialog, so rebuild has to run before them.
 */
using System;
using System.Linq;
using System.ComponentModel;
using System.IO;
using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Atoms;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	public class FileViewSpec: TextBoxAndButtonViewSpec
	{
		public FileViewSpec()
		{
			m_type = ControlTypes.FileEditor;

			// This local FileComm is the file info that refresh and apply fall back to when the
			// bound data is not a FileComm.
			m_fileData = new FileComm();
			m_fileData.Name = "LocalFileInfo";

			Add(m_fileData);

			DataPath = "LocalFileInfo";
		}

		FileDialogViewSpec m_fileDialog;
		string m_filterString;
		FileViewSpecType m_fileViewType = FileViewSpecType.OpenFile;

		[Category("FileViewSpec")]
		[Description("The file type.")]
		[StateProperty(FieldTypes.Text)]
		public virtual FileViewSpecType FileViewType
		{
		 	get { return m_fileViewType; }
		 	set { m_fileViewType = value; }
		}

		[Category("FileViewSpec")]
		[Description("The file type.")]
		[StateProperty(FieldTypes.Text)]
		public virtual string FilterString
		{
		 	get { return m_filterString; }
		 	set { m_filterString = value; }
		}

		string m_fileName;
		[Category("FileViewSpec")]
		[Description("The file type.")]
		[StateProperty(FieldTypes.Text)]
		public virtual string FileName
		{
		 	get { return m_fileName; }
		 	set { m_fileName = value; }
		}

		/// <summary>
		/// When true, refreshValues leaves an empty path or name empty; when false it substitutes
		/// the working directory and file.dat.
		/// </summary>
		bool m_allowEmpty = true;
		[StateProperty(FieldTypes.Boolean)]
		[Category("FileViewSpec")]
		[Description("Does this button have an image?")]
		public virtual bool AllowEmpty
		{
		 	get { return m_allowEmpty; }
		 	set { m_allowEmpty = value; }
		}

		string m_filePath;
		[Category("FileViewSpec")]
		[Description("The file type.")]
		[StateProperty(FieldTypes.Text)]
		public virtual string FilePath
		{
		 	get { return m_filePath; }
		 	set { m_filePath = value; }
		}

		FileComm m_fileData;
		public FileComm FileInfo
		{
		 	get { return m_fileData; }
		 	set { m_fileData = value; }
		}

		// Ignore added commands.
		public override bool CanAddObject(ICommBase itemComm)
		{
			// A child carrying the file info's name is admitted even where the base rule would
			// refuse it.
			return itemComm.Name == "LocalFileInfo" || base.CanAddObject(itemComm);
		}

		protected override void rebuild(ICommContext context)
        {
			// Each rebuild creates a fresh dialog spec, adds it as a child and replaces the
			// reference held in m_fileDialog.
			m_fileDialog = new FileDialogViewSpec();
			m_fileDialog.Name = "FileDialog";
			// A FileViewType outside these three cases keeps the dialog's default OpenFile type.
			switch (FileViewType)
			{
				case FileViewSpecType.ChooseDirectory:
					m_fileDialog.DialogType = FileDialogType.OpenFolder;
					break;
				case FileViewSpecType.OpenFile:
					m_fileDialog.DialogType = FileDialogType.OpenFile;
					break;
				case FileViewSpecType.SaveFile:
					m_fileDialog.DialogType = FileDialogType.SaveFile;
					break;
			}

			Add(m_fileDialog);

			base.rebuild(context);
		}

		public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
		{
			// Only a Checked command raised by this spec itself opens the dialog. Every other
			// command, including Checked from another sender, goes to the base handler.
			if (args.CommandName == "Checked" && sender == this)
			{
				// The return value of Activate is not checked, so the control text is set from
				// whatever name or folder the dialog spec holds afterwards.
				m_fileDialog.Activate(args.Context, true);

				switch (FileViewType)
				{
					case FileViewSpecType.ChooseDirectory:
						((IValue)ControlProxy).StringValue = m_fileDialog.FolderPath;
						break;
					case FileViewSpecType.OpenFile:
						((IValue)ControlProxy).StringValue = m_fileDialog.FileName;
						break;
					case FileViewSpecType.SaveFile:
						((IValue)ControlProxy).StringValue = m_fileDialog.FileName;
						break;
				}
			}
			else
			{
				base.HandleCommandEvent(sender, args);
			}
		}

	    public override void FireValueChanged(bool fireEvent)
		{
			 base.FireValueChanged(fireEvent);
		}

	    /// <summary>
	    /// Copy data from the comm data to the spec data.
	    /// </summary>
	    /// <param name="context"></param>
	    protected override void reset(ICommContext context)
		{
		    base.reset(context);
		}

	    /// <summary>
	    /// Copies data from the spec to the control.
	    /// </summary>
	    /// <param name="context"></param>
	    protected override void refreshValues(ICommContext context)
		{
		    base.refreshValues(context);

			FileComm fileInfo = null;

		   	var data = GetData(context);

			// Only a single data item is interpreted; with zero or several items, FilePath,
			// FileName and FilterString keep their previous values.
			if (data.Count == 1)
			{
				var p = data[0];

				if (data[0] is FileComm)
				{
					fileInfo = (FileComm)data[0];

					// FilePath takes the directory part, e.g. FullPath C:\data\a.txt gives
					// C:\data, while FileName comes from the FileComm's Name.
					FilePath = System.IO.Path.GetDirectoryName(fileInfo.FullPath);

					FileName = fileInfo.Name;

					FilterString = fileInfo.Filter;
				}
				else if (p is StringComm)
				{
					fileInfo = m_fileData;

					string fullPath = ((StringComm)data[0]).Value;

					FileName = System.IO.Path.GetFileName(fullPath);

					fileInfo.Value = FileName;

					string ext = System.IO.Path.GetExtension(FileName);

					// A bare name such as a.txt equals its own file name, so FilePath and FullPath
					// are left as they were; C:\data\a.txt sets FilePath to C:\data.
					if (fullPath != FileName)
					{
						FilePath = System.IO.Path.GetDirectoryName(fullPath);
						fileInfo.FullPath = fullPath;
					}
				}
			}

			if (String.IsNullOrEmpty(FilePath) && !AllowEmpty)
				FilePath = context.CurrentApplication.GetWorkingDirectory(context);

			if (String.IsNullOrEmpty(FileName) && !AllowEmpty)
				FileName = "file.dat";
			
			if (fileInfo == null)
				fileInfo = m_fileData;

			// The filter always reaches the dialog, but the dialog's name and folder and the
			// control text are set only when FilePath is non-empty.
			m_fileDialog.Filter = FilterString;

			if (FilePath != null && FilePath != "")
			{
				switch (FileViewType)
				{
					case FileViewSpecType.ChooseDirectory:
						m_fileDialog.FolderPath = FilePath;
						((IValue)ControlProxy).StringValue = FilePath;
						break;
					case FileViewSpecType.OpenFile:
						m_fileDialog.FileName = FileName;
						m_fileDialog.FolderPath = FilePath;
						((IValue)ControlProxy).StringValue = System.IO.Path.Combine(FilePath, FileName);
						break;
					case FileViewSpecType.SaveFile:
						m_fileDialog.FileName = FileName;
						m_fileDialog.FolderPath = FilePath;
						((IValue)ControlProxy).StringValue = System.IO.Path.Combine(FilePath, FileName);
						break;
				}
			}
		}

	    /// <summary>
	    /// Copies data from the control to the spec data
	    /// </summary>
	    /// <param name="context"></param>
	    protected override void applyValues(ICommContext context)
		{
		    base.applyValues(context);

			FileComm fileInfo = null;
			StringComm strInfo = null;

	        var data = GetData(context);
			// The buddy is looked up here to decide whether to update, then again before calling
			// SetData.
			bool doUpdate = GetBuddy(context) is IGuiSetupAid;

			if (data.Count == 1)
			{ 
				var p = data[0];

				if (data[0] is FileComm)
				{
					fileInfo = (FileComm)data[0];
				}
				else if (p is StringComm)
				{
					strInfo = (StringComm)p;
				}
			}

			if (fileInfo == null)
				fileInfo = m_fileData;

			// The dialog spec is the source here: its folder and name replace FilePath and
			// FileName before any defaults apply.
			FilePath = m_fileDialog.FolderPath;
			FileName = m_fileDialog.FileName;
			string stringValue = string.Empty;

			// stringValue is fixed before the defaults below. With folder C:\data and no name, the
			// control and any bound StringComm get an empty value, while the file info still gets
			// C:\data\file.dat.
			if (!String.IsNullOrEmpty(FilePath) && !String.IsNullOrEmpty(FileName))
				stringValue = System.IO.Path.Combine(m_fileDialog.FolderPath, m_fileDialog.FileName);
			else
				stringValue = "";

			if (String.IsNullOrEmpty(FilePath))
				FilePath = context.CurrentApplication.GetWorkingDirectory(context);

			if (String.IsNullOrEmpty(FileName))
				FileName = "file.dat";

			switch (FileViewType)
			{
				case FileViewSpecType.ChooseDirectory:
					((IValue)ControlProxy).StringValue = FilePath;
					break;
				case FileViewSpecType.OpenFile:
					((IValue)ControlProxy).StringValue = stringValue;
					break;
				case FileViewSpecType.SaveFile:
					((IValue)ControlProxy).StringValue = stringValue;
					break;
			}

			// The file info is written on every apply, using either the bound FileComm or the
			// local one.
			fileInfo.Filter = FilterString;
			fileInfo.Value = FileName;
			fileInfo.FullPath = System.IO.Path.Combine (FilePath, FileName);

			if (strInfo != null)
				strInfo.Value = stringValue;

			// The setup aid receives only the file name, not the full path, under this spec's
			// DataPath.
			if (doUpdate)
				((IGuiSetupAid)GetBuddy(context))?.SetData(DataPath, FileName, context);
		}
	}
}
