/*
 * Writes a set of documents to a CSV file, then opens the file with the desktop's default program.
 * run gets a location from getExportLocation and the documents from getItems. It builds the
 * columns from every item's fields, leaving out the fields each item lists in NonDatabaseFields.
 * It then writes a header of column names and one encoded row per item with each column's
 * formatted value. Both sources are virtual methods, so a subclass decides where the file goes and
 * which documents become rows.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Utils;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Commands
{
	public class ExportLibraryCommand : ModelCommand
	{
		private string m_libraryName = null;

		private int m_recordStart = 0;

		private int m_maxRecords = 10000;

		private string m_filename = null;

		private bool m_exportRaw = false;

		[StatePropertyAttribute(FieldTypes.Text)]
		[Category("ExportLibraryCommand")]
		[Description("")]
		public virtual string LibraryName
		{
			get
			{
				return m_libraryName;
			}
			set
			{
				m_libraryName = value;
			}
		}

		[StatePropertyAttribute(FieldTypes.Integer)]
		[Category("ExportLibraryCommand")]
		[Description("")]
		public virtual int RecordStart
		{
			get
			{
				return m_recordStart;
			}
			set
			{
				m_recordStart = value;
			}
		}

		[StatePropertyAttribute(FieldTypes.Integer)]
		[Category("ExportLibraryCommand")]
		[Description("")]
		public virtual int MaxRecords
		{
			get
			{
				return m_maxRecords;
			}
			set
			{
				m_maxRecords = value;
			}
		}

		[StatePropertyAttribute(FieldTypes.Boolean)]
		[Category("ExportLibraryCommand")]
		[Description("")]
		public virtual bool ExportRawData
		{
			get
			{
				return m_exportRaw;
			}
			set
			{
				m_exportRaw = value;
			}
		}

		[StatePropertyAttribute(FieldTypes.Text)]
		[Category("ExportLibraryCommand")]
		[Description("")]
		public virtual string Filename
		{
			get
			{
				return m_filename;
			}
			set
			{
				m_filename = value;
			}
		}

		public ExportLibraryCommand()
		{
			m_commandKey = "ExportLibrary";
			m_dataArgPropertyNames = "LibraryName,Filename,RecordStart,MaxRecords,ExportRawData";
			// The default name offered in the save dialog; the Filename property reads and sets
			// it.
			m_filename = "ExportLibrary.csv";
			m_exportRaw = false;
		}

		protected override void run(ICommBase sender, CommandEventArgs args)
		{
			string exportLocation = getExportLocation(args.Context);
			Dictionary<string, FieldInfoPacket> columns = new Dictionary<string, FieldInfoPacket>();
			// A null or empty location means no file name came back, so nothing is written.
			if (string.IsNullOrEmpty(exportLocation))
			{
				return;
			}
			// Encoding.ASCII turns non-ASCII characters into '?', and append: false truncates any
			// existing file at this location.
			StreamWriter streamWriter = new StreamWriter(exportLocation, append: false, Encoding.ASCII);
			List<IDocumentComm> items = getItems(args.Context);
			List<string> excludedFields = new List<string>();
			foreach (IDocumentComm item in items)
			{
				// Exclusions apply per item: the list is refilled from each item's own
				// NonDatabaseFields before that item's fields are checked.
				excludedFields.Clear();
				excludedFields.AddRange(StringUtilities.SplitByComma(item.NonDatabaseFields));
				List<FieldInfoPacket> allFieldsAndType = item.GetAllFieldsAndType();
				foreach (FieldInfoPacket field in allFieldsAndType)
				{
					string fieldName = field.FieldName.Replace(" ", "");
					// A dotted name, with its spaces removed, is excluded when it or any leading
					// part of it is listed. For example, "Supply Air.Temp.Max" is checked as
					// "SupplyAir.Temp.Max", then "SupplyAir.Temp", then "SupplyAir".
					if (fieldName.Contains("."))
					{
						List<string> nameParts = StringUtilities.SplitByString(fieldName, ".");
						bool excluded = false;
						while (nameParts.Count > 0)
						{
							if (excludedFields.Contains(StringUtilities.JoinByString(nameParts, ".")))
							{
								excluded = true;
								break;
							}
							nameParts.Remove(nameParts[nameParts.Count - 1]);
						}
						if (excluded)
						{
							continue;
						}
					}
					else if (excludedFields.Contains(field.FieldName) || excludedFields.Contains(field.FieldName.Replace(" ", "")))
					{
						continue;
					}
					// Columns are keyed by the field name as given, spaces included. A later
					// item's field with the same name replaces the stored packet, so the last one
					// seen sets the FieldType used for date formatting.
					if (columns.ContainsKey(field.FieldName))
					{
						columns[field.FieldName] = field;
					}
					else
					{
						columns.Add(field.FieldName, field);
					}
				}
			}
			// The header and every row enumerate the same dictionary, so each value lines up under
			// its name. The header is joined plainly, while rows use the encoded join.
			streamWriter.WriteLine(StringUtilities.JoinByComma(new List<string>(columns.Keys)));
			List<string> row = new List<string>();
			foreach (IDocumentComm rowItem in items)
			{
				row.Clear();
				foreach (string key in columns.Keys)
				{
					// Every item is asked for every column, including columns that came only from
					// other items.
					string formattedPropertyValue = rowItem.GetFormattedPropertyValue(key, args.Context);
					// A Date value starting with '-' is parsed as a DateTime binary form, using
					// the part before the first comma if there is one. It is rewritten in
					// invariant culture with the local time zone id appended. A value that doesn't
					// parse is written unchanged.
					if (columns[key].FieldType == FieldTypes.Date && formattedPropertyValue.StartsWith("-"))
					{
						if (long.TryParse(formattedPropertyValue.Contains(",") ? StringUtilities.SplitByComma(formattedPropertyValue)[0] : formattedPropertyValue, out var result))
						{
							DateTime dateTime = DateTime.FromBinary(result);
							formattedPropertyValue = $"{dateTime.ToString("ddd dd MMM yyyy h:mm tt zzz", CultureInfo.InvariantCulture)} {TimeZoneInfo.Local.Id}";
						}
					}
					row.Add(formattedPropertyValue);
				}
				streamWriter.WriteLine(StringUtilities.JoinByCommaEncoded(row));
			}
			streamWriter.Close();
			if (File.Exists(exportLocation))
			{
				// Opens the CSV with whichever program is set for the file type.
				FileUtilities.OpenWithDesktop(exportLocation);
			}
		}

		/// <summary>
		/// Shows a save-file dialog seeded with Filename and a CSV filter, and returns whatever
		/// FileName the spec holds once Activate returns.
		/// </summary>
		protected virtual string getExportLocation(ICommContext context)
		{
			FileDialogViewSpec obj = new FileDialogViewSpec
			{
				DialogType = FileDialogType.SaveFile,
				FileName = Filename,
				Filter = "Comma Delimited File|*.csv"
			};
			obj.Activate(context, false);
			return obj.FileName;
		}

		/// <summary>
		/// Supplies the documents to export, one CSV row each; this version returns an empty list,
		/// which yields a file with an empty header line and no rows.
		/// </summary>
		protected virtual List<IDocumentComm> getItems(ICommContext context)
		{
			return new List<IDocumentComm>();
		}
	}
}
