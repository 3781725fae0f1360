/*
 * Shows IRemoteSession jobs, read from a container named RSF Jobs, as table rows, and answers the
 * four buttons it builds and the table's row selection. refreshValues produces the rows and fills
 * m_selMap, which maps each row's first-column value to its row index. The button handlers act
 * only when SelectedId is a key in that map. Retrieve downloads the selected job's report through
 * a ReportComm, and Delete removes the project through CoolSimRSF.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Extensions;
using Welvoro.CoolSim.Interfaces;
using System.Collections.Generic;

namespace Welvoro.CoolSim.Specs
{
	public class RSFListManagerViewSpec : GeneralListManagerViewSpec<IRemoteSession>
	{
		public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
		{
			// Only controls whose BuddyId is this spec's GUID are handled here; buildButtons sets
			// that id on every button. Other senders, commands or button names fall through to the
			// base class.
			if (sender is ButtonViewSpec && (sender as ButtonViewSpec).BuddyId == this.GUID)
			{
				// Handle a button press
				if (args.CommandName == "Pressed" && sender.Name == "Retrieve")
                {
					getListData(args.Context);

					// Download the report of the selected job
					if (SelectedId != null && m_selMap.ContainsKey(SelectedId))
					{
						var index = m_selMap[SelectedId];

						// The boolean from DownloadReport is not checked, so the view refreshes
						// whether or not the download succeeded.
						DownloadReport(args);

						RefreshValues(args.Context, true);
						FireValueChanged(true);
					}
				}
				else if (args.CommandName == "Pressed" && sender.Name == "Refresh")
				{
					getListData(args.Context);
					RefreshList(args);
					RefreshValues(args.Context, true);
					FireValueChanged(true);
				}
				else if (args.CommandName == "Pressed" && sender.Name == "Kill")
				{
					getListData(args.Context);
					// Indexing the map directly would throw KeyNotFoundException when SelectedId is
					// empty or no longer in the list, so the ContainsKey check used for Retrieve
					// comes first.
					if (SelectedId == null || !m_selMap.ContainsKey(SelectedId)) return;
					var index = m_selMap[SelectedId];

					RefreshValues(args.Context, true);
					FireValueChanged(true);
				}
				else if (args.CommandName == "Pressed" && sender.Name == "Delete")
				{
					getListData(args.Context);
					if (SelectedId == null || !m_selMap.ContainsKey(SelectedId)) return;
					var index = m_selMap[SelectedId];

					//Delete project from RSF cluster
					DeleteReport(args);

					// The result of DeleteReport is ignored, so the list refreshes even if the
					// deletion failed.
					RefreshValues(args.Context, true);
					FireValueChanged(true);
				}
				else
				{
					base.HandleCommandEvent(sender, args);
				}
			}
			else if (sender is TableViewSpec && (sender as TableViewSpec).BuddyId == this.GUID)
			{
				// Handle a row selection
				if (args.CommandName == "Selected" && sender.Name == "Items")
				{
					if (args.Data.ContainsKey("SelectedId"))
					{
						// SelectedId changes only when some item's Name equals the id the table
						// sent. An unmatched id leaves the previous selection in place.
						var selId = args.Data["SelectedId"].ToString();
						var items = getListData(args.Context);
						for (int i = 0; i < items.Count; i++)
						{
							if (items[i].Name == selId)
							{
								SelectedId = selId;
							}
						}
					}
					// Every button, Kill and Delete included, is enabled on any Selected event,
					// even one that carried no SelectedId.
					foreach (var but in m_buttons)
					{
						but.Value.Enabled = true;
					}
				}
				else
				{
					base.HandleCommandEvent(sender, args);
				}
			}
			else
			{
				base.HandleCommandEvent(sender, args);
			}
		}

		protected override List<IRemoteSession> getListData(ICommContext context)
		{
			List<IRemoteSession> toReturn = new List<IRemoteSession>();

			var list = GetData(context);

			// Only the first element is inspected. It must be a container named RSF Jobs;
			// otherwise an empty list comes back, so callers can read Count directly.
			if (list.Count > 0 && list[0] is IContainerComm && list[0].Name == "RSF Jobs")
			{
				toReturn = ((IContainerComm)list[0]).GetCommChildren<IRemoteSession>();
			}

			return toReturn;
		}

		protected override void refreshValues(ICommContext context)
		{
			var items = getListData(context);
			// Nothing to do if the count or data is zero
			if (items.Count > 0 && items[0] is RemoteSession)
			{
				// Build a 2 dimensional list, each row is the values for the column fields in our list
				// For each item being displayed in the list build lines of strings from the columns listed in the Column Fields
				var lines = new List<List<object>>();
				foreach (RemoteSession item in items)
				{
					var line = new List<object>();

					for (int i = 0; i < m_colFields.Count; i++)
					{
						line.Add(item.GetPropertyOrAtomValue(m_colFields[i]));
					}
					// Each row's first-column value becomes its key, mapped to its position. With
					// three items, the third is stored with index 2, the number of lines added
					// before it.
					m_selMap[((string)item.GetPropertyOrAtomValue(m_colFields[0]))] = lines.Count;
					lines.Add(line);
				}

				// Set the ROW Data for clients
				((ITable)m_lineItems.ControlProxy).SetRowData(lines);
				// Rows are set first and the selection is applied afterwards, so the table marks
				// the current SelectedId among the new rows.
				if (!string.IsNullOrEmpty(SelectedId))
				{
					m_lineItems.SelectedId = SelectedId;
				}
			}
			base.refreshValues(context);
		}
		protected override void buildButtons(IViewSpec parent, ICommContext context)
		{
			// The three arrays are read at the same index, so they must stay the same length and
			// order. The names must match the strings tested in HandleCommandEvent.
			var btnNames = new string[] { "Retrieve", "Refresh", "Kill", "Delete" };
			var rscNames = new string[] { "Retrieve.png", "Refresh.png", "Kill.png", "Delete.png" };
			var btnLabels = new string[] { "Retrieve", "Refresh", "Kill", "Delete" };

			for (var i = 0; i < btnNames.Length; i++)
			{
				var btn = new ButtonViewSpec();
				btn.Name = btnNames[i];
				btn.ResourceId = rscNames[i];
				btn.Label = btnLabels[i];
				btn.BuddyId = this.GUID;
				btn.Width = 75;
				btn.LeftPadding = 2;
				btn.RightPadding = 2;
				btn.LeftMargin = 0;
				btn.LeftPadding = 0;
				// Only Refresh starts enabled; the other three wait for a row selection to turn
				// them on.
				if ("Refresh" == btnNames[i])
				{
					btn.Enabled = true;
				}
				else
				{
					btn.Enabled = false;
				}
				m_buttons[btnNames[i]] = btn;
				parent.Add(btn);
			}

		}

		protected bool DownloadReport(CommandEventArgs args)
		{
			var app = (CoolSimApplication)args.Context.CurrentApplication;
			var package = (CoolSimPackage)args.Context.CurrentPackage;

			var items = getListData(args.Context);

			int jobID = 0;

			// If several items share the selected name, the last one's JobId is used. If none
			// matches, jobID stays 0 and is sent as the text 0.
			foreach (RemoteSession item in items)
			{
				if (item.Name == SelectedId)
				{
					jobID = item.JobId;
				}
			}

			// The report goes to a folder under the temp path named after the selection. With a
			// temp path of C:\Temp\ and SelectedId job7, ReportDir becomes C:\Temp\job7\Report\.
			var sim = new ReportComm("", args.Context)
			{
				Name = "Latest Report",
				SentToRSF = true,
				Downloaded = false,
				ReportDir = System.IO.Path.GetTempPath() + SelectedId + @"\Report\",
				ReportName = SelectedId,
				MainReportFileName = "data_center_report.html",
				JobID = jobID.ToString()
			};

			// Download Report
			return sim.DownloadReport(true);
		}
		protected bool DeleteReport(CommandEventArgs args)
		{
			CoolSimRSF coolsimrsf= new CoolSimRSF(args.Context);
			return coolsimrsf.DeleteProject(SelectedId);
		}
		protected void RefreshList(CommandEventArgs args)
		{

		}

	}
}
