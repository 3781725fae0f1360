/*
 * Shows one kind of room object at a time as a sheet whose rows are keyed by GUID: cooling units,
 * supplemental coolers, rack rows, PDUs, tile rows, baffles, grilles, cable cutouts, diffusers,
 * air inlets and outlets, or the runs of CRAC Parameter Variation. Load reads the kind and an
 * optional group from the context, build fills m_sheet and m_objects from the model, and publish
 * sends the view a copy with the pending edits laid over it. Commands from the view arrive in
 * HandleCommandEvent; edits wait in m_changes until Apply converts them back to base units, writes
 * them through atom, refreshes derived values and rebuilds the sheet in its shown order. Sorting
 * reorders m_sheet and pushes that order into the shared sort-container lists. A separate group of
 * methods builds plain DataTables of cooling units, rack rows or PDUs for a caller that passes the
 * kind.
 */
namespace Welvoro.CoolSim.Forms.Models
{
	using Welvoro;
	using Welvoro.Comm;
	using Welvoro.Comm.Atoms;
	using Welvoro.Comm.Base;
	using Welvoro.Comm.Commands;
	using Welvoro.Comm.Context;
	using Welvoro.Comm.Containers;
	using Welvoro.Comm.Graphics.Geometry;
	using Welvoro.Comm.Graphics.Interfaces;
	using Welvoro.Comm.Graphics.Setup;
	using Welvoro.Comm.Gui.UtilityControls;
	using Welvoro.Comm.Singletons;
	using Welvoro.CoolSim.Comms;
	using Welvoro.CoolSim.DataComms;
	using Welvoro.CoolSim.Forms.Controllers;
	using Welvoro.CoolSim.Scripts;
	using Welvoro.CoolSim.Singletons;
	using System;
	using System.Collections.Generic;
	using System.Data;
	using System.Linq;
	using System.Windows.Forms;

	/// <summary>
	/// Shows one type of object as a spreadsheet. Every value is skinned here; nothing is written to
	/// the model until the user applies the changes.
	/// </summary>
	public class DataViewerModel : ModelBase
	{
		/// <summary>
		/// Bounds the walk up the geometry parents in inGroup, so it stops after 20 levels however
		/// long the chain of parents is.
		/// </summary>
		private const int MaxAncestors = 20;
		/// <summary>
		/// Supplies the column names of the DataTables built by createTable; the sheet builders do
		/// not use it.
		/// </summary>
		private Headers m_headerconstants;
		/// <summary>
		/// Supplies the quantity names that decide unit conversion for each numeric column.
		/// </summary>
		private QuantityConstants m_quantityCostant;
		protected CoolSimApplication m_app;

		/// <summary>Ok if the changes were applied, otherwise Cancel because the window was closed.</summary>
		public EndType ExitType { get; set; }
		/// <summary>
		/// Pending edits keyed by GUID and column key. They are laid over the sheet in shown() and
		/// cleared by Load, Discard, Apply and reload.
		/// </summary>
		private readonly DetailsChanges m_changes = new DetailsChanges();
		/// <summary>
		/// The sheet exactly as read from the model, with no pending edits in it; build replaces it
		/// whole, and shown() works on a copy.
		/// </summary>
		private DetailsSheet m_sheet;
		/// <summary>
		/// GUID to model object for each row made by addRow. Rows of parameter-variation runs are
		/// not in it, so Apply and EditComponent find nothing for them. Cleared at the start of
		/// each build.
		/// </summary>
		private readonly Dictionary<string, ICommBase> m_objects = new Dictionary<string, ICommBase>();
		/// <summary>
		/// Column key to the preferred units string, filled by number(key, label, quantity) and
		/// read by withoutTypedUnit.
		/// </summary>
		private readonly Dictionary<string, string> m_units = new Dictionary<string, string>();
		/// <summary>
		/// Null means the whole model is shown; otherwise only objects that inGroup finds in this
		/// group.
		/// </summary>
		private GeometryGroup m_group;
		/// <summary>
		/// Picks the builder in build, the airflow formula in recompute and the list reordered in
		/// keepReportOrder.
		/// </summary>
		private string m_kind = "";
		/// <summary>
		/// Room air density times the specific heat constant, recomputed on each build and passed
		/// to the airflow formulas in recompute.
		/// </summary>
		private double m_rhoCp;
		/// <summary>
		/// True once anything was applied or an object's own editor was opened; the Closed command
		/// turns it into ExitType.
		/// </summary>
		private bool m_applied;

		/// <summary>
		/// Opening text shared by every editable sheet; builders append their own sentence to it.
		/// </summary>
		private const string EditIntro = "Type into a cell to change it, or select several cells and use Set to give them one value. " +
			"Nothing changes in the model until you press Apply.";

		public DataViewerModel(ICommContext context)
			: base(context)
		{
			m_headerconstants = new Headers(context);
			m_quantityCostant = new QuantityConstants();
			// The cast throws InvalidCastException if the context's application is of another
			// type.
			m_app = (CoolSimApplication)context.CurrentApplication;
		}

		/// <summary>Called when a command is executed. Commands are from the panel to the model.</summary>
		public override void HandleCommandEvent(IView sender, CommandEventArgs args)
		{
			// A command sent without data gets an empty dictionary, so ApplyChanges, Reload and
			// Closed work without one; commands that read a key still throw if that key is absent.
			var data = args.Data ?? new Dictionary<string, object>();
			switch (args.CommandName)
			{
				case "SetCells":
					// The "Edits" entry must be a List<DetailsEdit>, or the cast throws.
					setCells((List<DetailsEdit>)data["Edits"]);
					break;
				case "ApplyChanges":
					applyChanges();
					break;
				case "DiscardChanges":
					// Only the pending store is emptied; the model is untouched, and the publish
					// that follows resends the sheet so every overlaid cell returns to the model's
					// value.
					m_changes.Clear();
					publish("Changes discarded.", false);
					break;
				case "RevertCells":
					// Removes the pending value of each listed cell only; the empty message then
					// replaces whatever message was shown.
					foreach (var c in (List<DetailsEdit>)data["Edits"])
						m_changes.Remove(c.Guid, c.Key);
					publish("", false);
					break;
				case "SortData":
					sortData((string)data["Key"], (bool)data["Ascending"]);
					break;
				case "EditComponent":
					editComponent((string)data["Guid"]);
					break;
				case "Reload":
					reload();
					break;
				case "Closed":
					// Ok whenever anything was applied while the window was open, even if later
					// edits were discarded before closing.
					ExitType = m_applied ? EndType.Ok : EndType.Cancel;
					break;
				default:
					break;
			}
		}

		/// <summary>Command handler that calculates the data and outputs it to the data viewer.</summary>
		public override void Load()
		{
			// Each Load starts from Cancel with no pending edits, so state from an earlier opening
			// of the same instance does not carry over.
			ExitType = EndType.Cancel;
			m_applied = false;
			m_changes.Clear();
			// A missing kind becomes "", which build does not recognise, so nothing is shown.
			m_kind = Context.GetDataItem("ComponentType") as string ?? "";
			m_group = Context.HasDataItem("DetailsGroup") ? Context.GetDataItem("DetailsGroup") as GeometryGroup : null;
			try
			{
				// Null means there is no earlier row order to keep. A false result means the kind
				// is not covered, and the dialog is not opened.
				if (!build(null))
					return;
			}
			catch (Exception ex)
			{
				// Any failure while reading the model is reported in a warning box, and the dialog
				// is not opened.
				DaylightMessageBox.Show("The details could not be shown: " + ex.Message, "Details", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return;
			}
			// The first publish uses "LoadAndShowDialog" to open the dialog; every later publish
			// uses the default "SheetChanged".
			publish(null, false, "LoadAndShowDialog");
		}

		private void publish(string message, bool problem, string command = "SheetChanged")
		{
			// Each publish carries a freshly overlaid sheet, the pending store itself, the message
			// and whether that message reports a problem.
			var data = new Dictionary<string, object>
			{
				{ "Sheet", shown() },
				{ "Changes", m_changes },
				{ "Message", message },
				{ "Problem", problem }
			};
			FireModelPropertyChanged(this, CreateCommandEventArgs(command, data));
		}

		/// <summary>The sheet as it will be shown: what the model says, with unapplied changes laid over it.</summary>
		private DetailsSheet shown()
		{
			// Sheet-level settings are carried across unchanged; only the rows are rebuilt.
			var sheet = new DetailsSheet
			{
				Kind = m_sheet.Kind,
				Heading = m_sheet.Heading,
				Intro = m_sheet.Intro,
				LinkLabel = m_sheet.LinkLabel,
				ReadOnly = m_sheet.ReadOnly,
				Columns = m_sheet.Columns,
				SortKey = m_sheet.SortKey,
				SortAscending = m_sheet.SortAscending,
			};
			// A new row object is made for each row, so laying pending cells over it leaves
			// m_sheet as the model reads.
			foreach (var row in m_sheet.Rows)
			{
				var r = new DetailsRow { Guid = row.Guid };
				foreach (var cell in row.Cells)
					r.Cells[cell.Key] = pendingCell(row.Guid, cell.Key, cell.Value) ?? cell.Value;
				// Runs after every cell of the row has been overlaid, so the airflow sees pending
				// heat, rise and liquid values together.
				recompute(r);
				sheet.Rows.Add(r);
			}
			return sheet;
		}

		/// <summary>A cell as it will be read back if the changes are applied; what it is shown as while it waits.</summary>
		private DetailsCell pendingCell(string guid, string key, DetailsCell original)
		{
			// Null when the cell has no pending value, so the caller keeps the model's cell.
			var pending = m_changes.Get(guid, key);
			if (pending == null)
				return null;
			// The stored pending cell is cloned, so setting Why here does not alter what Apply
			// will write.
			pending = pending.Clone();
			var unit = m_sheet.Column(key)?.Unit;
			// For example an original of "24.5" in a column with unit "°C" gives "Changed from
			// 24.5 °C; not applied yet."; a cell with no value in use gives "Changed from not set;
			// not applied yet."
			var shownNow = original.Applies ? original.Text + (string.IsNullOrEmpty(unit) ? "" : " " + unit) : "not set";
			pending.Why = "Changed from " + shownNow + "; not applied yet.";
			return pending;
		}

		/// <summary>Works out the airflow again as soon as the heat, the rise or the share to liquid is changed.</summary>
		private void recompute(DetailsRow row)
		{
			var airflow = row["Airflow"];
			// Only rows with an airflow value in use, in a column marked Computed, are worked out
			// again; in this class that means rack rows set by heat load and PDUs.
			if (airflow == null || !airflow.Applies || !(m_sheet.Column("Airflow")?.Computed ?? false))
				return;
			// With none of the three inputs pending, the stored airflow read from the model is
			// left as it is.
			if (!m_changes.IsPending(row.Guid, "Heat")
			    && !m_changes.IsPending(row.Guid, "Rise")
			    && !m_changes.IsPending(row.Guid, "Liquid"))
				return;
			// Heat and rise are taken back to the model's base units, because the formulas work
			// with m_rhoCp in those units.
			var heat = baseValue(row.Guid, "Heat", row["Heat"]);
			var rise = baseValue(row.Guid, "Rise", row["Rise"]);
			// The liquid share is a plain percent with no quantity, so it goes to the rack formula
			// without conversion; PDUs have no liquid column and use the two-input formula.
			double flow = m_kind == "RACK"
				? DetailsRules.RackAirflowPerRack(heat, row["Liquid"].Value.GetValueOrDefault(), m_rhoCp, rise)
				: DetailsRules.PduAirflow(heat, m_rhoCp, rise);
			// The result goes back to display units through number, and the lock keeps the airflow
			// cell's existing reason.
			row["Airflow"] = number(flow, m_quantityCostant.VolumeFlowRate).Locked(airflow.Why);
		}

		#region Building the sheets

		/// <summary>Fills m_sheet from the model. Returns false when the current components are made up of types of object the details view does not cover.</summary>
		private bool build(List<string> keepOrder)
		{
			// Both maps are rebuilt from scratch, so an object deleted from the model leaves no
			// entry behind.
			m_objects.Clear();
			m_units.Clear();
			// For example, a density of 1.2 and a specific heat of 1005 give 1206.
			m_rhoCp = ((CoolSimDoc)Context.CurrentRootDocument).GetRoom().Density.Value * CoolSimConstants.Instance.SpecificHeatConstanat.Value;
			var sheet = new DetailsSheet { Kind = m_kind };
			// Every kind starts with a frozen Name column before its own columns.
			sheet.Columns.Add(new DetailsColumn { Key = "Name", Label = "Name", Frozen = true });
			// Without a group the members set stays null, and inGroup then lets every object
			// through.
			var members = m_group == null ? null : groupMembers();
			switch (m_kind)
			{
				case "CRAC":
					buildCracs(sheet, members);
					break;
				case "SUPPLEMENTAL COOLER":
					buildCoolers(sheet, members);
					break;
				case "RACK":
					buildRackRows(sheet, members);
					break;
				case "PDU":
					buildPdus(sheet, members);
					break;
				case "TILE":
					buildTileRows(sheet, members);
					break;
				case "BAFFLE":
					buildBaffles(sheet, members);
					break;
				case "GRILL":
					// The search for "Grill" is narrowed to objects whose Type is exactly "Grill".
					buildOpenings(sheet, members, "Grilles", CoolSimDocument.GetCommChildrenByType("Grill", true).Where(c => c.Type == "Grill"));
					break;
				case "CABLE":
					var cables = CableSortContainer.GetInstance();
					// The shared cutout list is brought into line with the cable container's
					// cutouts, matched by name, before its order is used for the rows.
					DetailsRules.SyncOrder(cables.CutOutList,
						((CableContainer)CoolSimDocument.GetCommChildrenByType("CableContainer", true)[0]).OfType<Cutout>().ToList(),
						c => c.Name);
					buildOpenings(sheet, members, "Cable cutouts", cables.CutOutList);
					break;
				case "DIFFUSER":
					// Diffusers are gathered from every diffuser container and flattened into one
					// list.
					buildOpenings(sheet, members, "Diffusers", CoolSimDocument.GetCommChildrenByType("DiffuserContainer", true).OfType<IContainerComm>().SelectMany(c => c.OfType<Diffuser>()));
					break;
				case "VelocityIO":
					buildVelocityIOs(sheet, members);
					break;
				case "CPV":
					// Runs are never filtered by the group.
					buildRuns(sheet);
					break;
				default:
					// An unknown kind leaves m_sheet and its rows as they were; only the two maps
					// have been emptied.
					return false;
			}
			// For example, "Cooling units" in a group named "Hall 2" becomes "Cooling units in
			// Hall 2".
			if (m_group != null)
				sheet.Heading += " in " + m_group.Name;

			// Keep the rows in the order they were shown before, with any new ones after them.
			if (keepOrder != null)
			{
				// Maps each previously shown GUID to its old position.
				var position = new Dictionary<string, int>();
				for (var i = 0; i < keepOrder.Count; i++)
					position[keepOrder[i]] = i;
				// OrderBy is stable, so rows sharing no old position keep builder order. Example:
				// keepOrder [B, A] with new rows A, C, B gives keys A=1, C=2+1=3, B=0, so the
				// order is B, A, C.
				sheet.Rows = sheet.Rows
				    .Select((r, i) => new { Row = r, At = i })
				    .OrderBy(x => position.TryGetValue(x.Row.Guid, out var p) ? p : keepOrder.Count + x.At)
				    .Select(x => x.Row)
				    .ToList();
				// The sort setting is carried over along with the order; m_sheet may be null on
				// the first build, which is what the null-conditional guards.
				sheet.SortKey = m_sheet?.SortKey;
				sheet.SortAscending = m_sheet?.SortAscending ?? true;
			}
			// m_sheet is replaced only after the whole build succeeded, so an exception earlier
			// leaves the old sheet in place.
			m_sheet = sheet;
			return true;
		}

		private void buildCracs(DetailsSheet sheet, HashSet<string> members)
		{
			sheet.Heading = "Cooling units";
			sheet.Intro = EditIntro + " A dash means the value is not used by how that unit is set; point at it to see why.";
			// The shared cooling-unit list is brought into line with the container's units by
			// name, and its order then decides the row order.
			var cracs = CracSortContainer.GetInstance();
			DetailsRules.SyncOrder(cracs.ItemList, ((CracContainer)CoolSimDocument.GetCommChildrenByType("CracContainer", true)[0]).OfType<Crac>().ToList(), c => c.Name);
			// Read once per build; when on, supply temperature and fixed airflow are locked
			// because each run sets them.
			bool runsOn = parameterVariationOn();

			sheet.Columns.Add(text("Method", "Cooling set by"));
			// The two limits given to floored are in model base units and are converted to the
			// column's preferred units there.
			sheet.Columns.Add(floored(number("Capacity", "Cooling capacity", m_quantityCostant.CoolingCapacity), 1, 1));
			sheet.Columns.Add(floored(number("Drop", "Temperature drop", m_quantityCostant.RelativeTemperature), 1, 1));
			sheet.Columns.Add(floored(number("Supply", "Supply temperature", m_quantityCostant.Temperature), 1, 1));
			sheet.Columns.Add(floored(number("Thermostat", "Thermostat", m_quantityCostant.Temperature), 1, 1));
			sheet.Columns.Add(text("FlowMethod", "Airflow set by"));
			sheet.Columns.Add(floored(number("Airflow", "Airflow", m_quantityCostant.VolumeFlowRate), 7.3623e-06, 7.36238011e-05));

			foreach (var crac in cracs.ItemList.Where(c => inGroup(c, members)))
			{
				var row = addRow(sheet, crac, crac.Name);
				var airflowMethod = crac.AirFlowSpecificationMethod.Value;
				// A unit driven by VFD data is treated as set by supply temperature, whatever its
				// own Method says.
				var vfd = airflowMethod == (int)AirFlowSpecification.VFDDataGenerator;
				var method = vfd ? CracCoolingMethod.SupplyTemperature : crac.Method;
				// Phrase used in the reasons below, such as "its cooling capacity" or "its VFD
				// data".
				var holdsMethod = vfd ? "its VFD data" : methodPhrase(method);

				// The method is shown as a locked label; it is changed in the unit's own editor.
				row["Method"] = label(vfd ? "Supply temperature (VFD)" : methodName(method), methodChangeToolTip);
				// Only the field that matches the unit's method gets a value cell; the others
				// carry the reason they are not used.
				row["Capacity"] = method == CracCoolingMethod.CoolingCapacity
					? cell(sheet, crac.GUID, "Capacity", crac.CoolingCapacity) : DetailsCell.NotApplicable("Not used: this unit is set by " + holdsMethod + ".");
				row["Drop"] = method == CracCoolingMethod.TemperatureDrop
					? cell(sheet, crac.GUID, "Drop", crac.TemperatureDrop) : DetailsCell.NotApplicable("Not used: this unit is set by " + holdsMethod + ".");
				// A unit set by supply temperature has supply editable and thermostat unused;
				// every other method has the reverse.
				if (method == CracCoolingMethod.SupplyTemperature)
				{
					row["Supply"] = cell(sheet, crac.GUID, "Supply", crac.SupplyTemperature);
					if (runsOn)
						row["Supply"].Locked("Set per run by CRAC Parameter Variation.");
					row["Thermostat"] = DetailsCell.NotApplicable("Not used: a unit set by its supply temperature has no thermostat.");
				}
				else
				{
					row["Supply"] = DetailsCell.NotApplicable("Not used: this unit is set by " + holdsMethod + ".");
					row["Thermostat"] = cell(sheet, crac.GUID, "Thermostat", crac.ThermostatTemperature);
				}
				// Three airflow modes are told apart: fan curve, VFD, and otherwise fixed airflow.
				row["FlowMethod"] = label(airflowMethod == (int)AirFlowSpecification.FanCurveGenerator ? "Fan curve" : vfd ? "VFD" : "Fixed airflow", "Change how a unit's airflow is set in its own editor.");
				// A fan curve hides the airflow; VFD data locks it before parameter variation is
				// checked, so its reason wins when both apply.
				if (airflowMethod == (int)AirFlowSpecification.FanCurveGenerator)
					row["Airflow"] = DetailsCell.NotApplicable("Set by the unit's fan curve.");
				else
				{
					row["Airflow"] = cell(sheet, crac.GUID, "Airflow", crac.FlowRate);
					if (vfd)
						row["Airflow"].Locked("Set by the unit's VFD data.");
					else if (runsOn)
						row["Airflow"].Locked("Set per run by CRAC Parameter Variation.");
				}
			}
		}

		private void buildCoolers(DetailsSheet sheet, HashSet<string> members)
		{
			sheet.Heading = "Supplemental coolers";
			sheet.Intro = EditIntro + " A dash means the value is not used by how that cooler is set; point at it to see why.";
			// Takes the first supplemental cooling container found.
			var coolers = ((SupplementalCoolingContainer)CoolSimDocument.GetCommChildrenByType("SupplementalCoolingContainer", true)[0])
			    .OfType<SupplementalCooler>().ToList();
			// The drop column uses the quantity of the first cooler whose drop has its own, so its
			// unit follows the coolers; otherwise it uses relative temperature.
			var drops = coolers.Select(c => c.TempDrop.Quantity).FirstOrDefault(q => !string.IsNullOrEmpty(q)) ?? m_quantityCostant.RelativeTemperature;

			sheet.Columns.Add(text("Method", "Cooling set by"));
			sheet.Columns.Add(number("Capacity", "Cooling capacity", m_quantityCostant.CoolingCapacity));
			sheet.Columns.Add(number("Drop", "Temperature drop", drops));
			sheet.Columns.Add(number("Supply", "Supply temperature", m_quantityCostant.Temperature));
			sheet.Columns.Add(number("Thermostat", "Thermostat", m_quantityCostant.Temperature));
			sheet.Columns.Add(number("Airflow", "Airflow", m_quantityCostant.VolumeFlowRate));

			foreach (var cooler in coolers.Where(c => inGroup(c, members)))
			{
				var row = addRow(sheet, cooler, cooler.Name);
				var method = cooler.Method;
				// The cooler's method is cast to the cooling-unit enum so that the same names and
				// phrases are used for both kinds.
				var notUsed = "Not used: this cooler is set by " + methodPhrase((CracCoolingMethod)method) + ".";

				row["Method"] = label(methodName((CracCoolingMethod)method), "Change how a cooler is set in its own editor.");
				// Capacity, drop and supply each get a value cell only when they match the
				// cooler's method.
				row["Capacity"] = method == SpecificationMethods.CoolingCapacity
					? cell(sheet, cooler.GUID, "Capacity", cooler.CoolingCapacity) : DetailsCell.NotApplicable(notUsed);
				row["Drop"] = method == SpecificationMethods.TemperatureDrop
					? cell(sheet, cooler.GUID, "Drop", cooler.TempDrop) : DetailsCell.NotApplicable(notUsed);
				row["Supply"] = method == SpecificationMethods.SupplyTemperature
					? cell(sheet, cooler.GUID, "Supply", cooler.SupplyTemp) : DetailsCell.NotApplicable(notUsed);
				// The thermostat is unused for supply-temperature and performance-data coolers and
				// editable for the rest.
				if (method == SpecificationMethods.SupplyTemperature)
					row["Thermostat"] = DetailsCell.NotApplicable("Not used: a cooler set by its supply temperature has no thermostat.");
				else if (method == SpecificationMethods.PerformanceData)
					row["Thermostat"] = DetailsCell.NotApplicable("Set by the cooler's performance data.");
				else
					row["Thermostat"] = cell(sheet, cooler.GUID, "Thermostat", cooler.ThermostatTemperature);
				// Airflow is editable for every cooler.
				row["Airflow"] = cell(sheet, cooler.GUID, "Airflow", cooler.FlowRate);
			}
		}

		private void buildRackRows(DetailsSheet sheet, HashSet<string> members)
		{
			sheet.Heading = "Rack rows";
			sheet.Intro = EditIntro + " Airflow per rack follows from the heat, the share of it going to liquid cooling and the expected rise.";
			sheet.LinkLabel = "Open in Rack Builder";
			var rows = RackSortContainer.GetInstance();
			// The shared rack-row list is brought into line with the container's rows by name
			// before it orders the sheet.
			DetailsRules.SyncOrder(rows.ItemList, ((RackRowContainer)CoolSimDocument.GetCommChildrenByType("RackRowContainer", true)[0]).OfType<RackRow>().ToList(), r => r.Name);

			// A plain count: numeric, no quantity, so no unit conversion.
			sheet.Columns.Add(count("Racks", "Racks"));
			sheet.Columns.Add(floored(number("Heat", "Heat per rack", m_quantityCostant.Power), 1, 1));
			sheet.Columns.Add(floored(number("Rise", "Expected rise", m_quantityCostant.RelativeTemperature), 1, 1));
			// A percent column, 0 to 100, with no quantity, so values are never converted.
			sheet.Columns.Add(percent("Liquid", "Heat to liquid"));
			var flow = number("Airflow", "Airflow per rack", m_quantityCostant.VolumeFlowRate);
			// Computed makes setCells refuse typed values and lets recompute fill the cell from
			// the other inputs.
			flow.Computed = true;
			sheet.Columns.Add(flow);

			foreach (var comm in rows.ItemList.Where(r => inGroup(r, members)))
			{
				var row = addRow(sheet, comm, comm.Name);
				// The rack count is shown but locked; racks are added or removed elsewhere.
				row["Racks"] = DetailsCell.Number(comm.Racks.Count, comm.Racks.Count.ToString())
				    .Locked("Add or remove racks in Rack Builder.");
				// A row set rack by rack, or set by anything other than heat load, gets a reason
				// in all four thermal cells, and the loop skips to the next row.
				string blockedBy = null;
				if (comm.IndividualRackSpecification.Value)
					blockedBy = "Set rack by rack; open the row in Rack Builder.";
				else if (comm.ThermalSpecification != RackThermalSpecification.HeatLoad)
					blockedBy = "Set by temperature rise in the rack row's editor.";
				if (blockedBy != null)
				{
					row["Heat"] = DetailsCell.NotApplicable(blockedBy);
					row["Rise"] = DetailsCell.NotApplicable(blockedBy);
					row["Liquid"] = DetailsCell.NotApplicable(blockedBy);
					row["Airflow"] = DetailsCell.NotApplicable(blockedBy);
					continue;
				}
				row["Heat"] = cell(sheet, comm.GUID, "Heat", comm.HeatLoad);
				row["Rise"] = cell(sheet, comm.GUID, "Rise", comm.TempRiseExpected);
				row["Liquid"] = cell(sheet, comm.GUID, "Liquid", comm.HeatRejectedByLiquid);
				// Show the flow of the row's last rack, or the row's stored flow per rack when it has none.
				var worked = comm.Racks.OfType<Rack>().LastOrDefault()?.FlowRate.Value ?? comm.FlowRatePerRack.Value;
				// The stored airflow is shown locked until a pending heat, rise or liquid value
				// makes recompute work it out again.
				row["Airflow"] = number(worked, m_quantityCostant.VolumeFlowRate).Locked("Worked out from the heat, the heat to liquid and the expected rise when they were last applied.");
			}
		}

		private void buildPdus(DetailsSheet sheet, HashSet<string> members)
		{
			sheet.Heading = "PDUs";
			sheet.Intro = EditIntro + " Airflow follows from the heat and the temperature rise.";
			var container = HDUSortContainer.GetInstance();
			// The shared PDU list is brought into line with every object whose Type is "PDU",
			// matched by name.
			DetailsRules.SyncOrder(container.PDUList,
				CoolSimDocument.GetCommChildrenByType("PDU", true).Where(c => c.Type == "PDU").OfType<PDU>().ToList(),
				p => p.Name);
			sheet.Columns.Add(floored(number("Heat", "Heat", m_quantityCostant.Power), 1, 1));
			var rise = number("Rise", "Temperature rise", m_quantityCostant.RelativeTemperature);
			// The rise range starts above 0, with 0 itself excluded.
			rise.Min = 0; rise.MinExclusive = true;
			sheet.Columns.Add(rise);
			var flow = number("Airflow", "Airflow", m_quantityCostant.VolumeFlowRate);
			flow.Computed = true;
			sheet.Columns.Add(flow);

			foreach (var pdu in container.PDUList.Where(p => inGroup(p, members)))
			{
				var row = addRow(sheet, pdu, pdu.Name);
				row["Heat"] = cell(sheet, pdu.GUID, "Heat", pdu.HeatLoad);
				row["Rise"] = cell(sheet, pdu.GUID, "Rise", pdu.DeltaT);
				// The stored airflow is converted for display and locked; recompute replaces it
				// while heat or rise is pending.
				row["Airflow"] = number(pdu.FlowRate.Value, m_quantityCostant.VolumeFlowRate).Locked("Worked out from the heat and the temperature rise when they were last applied.");
			}
		}

		private void buildTileRows(DetailsSheet sheet, HashSet<string> members)
		{
			sheet.Heading = "Tile rows";
			sheet.Intro = EditIntro + " A row whose tiles are set one by one opens in its own editor.";
			sheet.LinkLabel = "Edit tile row";
			var rows = TileSortContainer.GetInstance();
			// The shared tile-row list is brought into line with the container's rows by name.
			DetailsRules.SyncOrder(rows.TileList, ((TileRowContainer)CoolSimDocument.GetCommChildrenByType("TileRowContainer", true)[0]).OfType<TileRow>().ToList(), t => t.Name);

			sheet.Columns.Add(count("Tiles", "Tiles"));
			sheet.Columns.Add(percent("Open", "Open area per tile"));

			foreach (var comm in rows.TileList.Where(t => inGroup(t, members)))
			{
				var row = addRow(sheet, comm, comm.Name);
				// The tile count is locked; tiles are added or removed in the row's own editor.
				row["Tiles"] = DetailsCell.Number(comm.Tiles.Count, comm.Tiles.Count.ToString())
				    .Locked("Add or remove tiles in the tile row's editor.");
				// Rows set tile by tile show only the reason and keep their tile count.
				if (comm.IndividualTileSpecification.Value)
				{
					row["Open"] = DetailsCell.NotApplicable("Set tile by tile; use Edit tile row.");
					continue;
				}
				// The open area comes from the row's last tile, or from the row's per-tile value
				// when it has no tiles; it is a percent, shown as stored.
				var tile = comm.Tiles.OfType<Tile>().LastOrDefault();
				var value = tile != null ? tile.PercentOpenArea.Value : comm.PercentOpenAreaPerTile.Value;
				row["Open"] = DetailsCell.Number(value, DetailsRules.Format(value));
			}
		}

		private void buildBaffles(DetailsSheet sheet, HashSet<string> members)
		{
			sheet.Heading = "Baffles";
			sheet.Intro = EditIntro;
			var baffles = BaffleSortContainer.GetInstance();
			// The shared baffle list is brought into line with the container's baffles by name.
			DetailsRules.SyncOrder(baffles.baffleList, ((BaffleContainer)CoolSimDocument.GetCommChildrenByType("BaffleContainer", true)[0]).OfType<Baffle>().ToList(), b => b.Name);
			sheet.Columns.Add(text("Flow", "Lets air through"));
			sheet.Columns.Add(percent("Open", "Open area"));
			foreach (var baffle in baffles.baffleList.Where(b => inGroup(b, members)))
			{
				var row = addRow(sheet, baffle, baffle.Name);
				var flows = baffle.AllowFlow.Value;
				// Whether a baffle lets air through is shown as a locked Yes or No.
				row["Flow"] = label(flows ? "Yes" : "No", "Change whether a baffle lets air through in its own editor.");
				// Open area is shown only for baffles that let air through; for the others the
				// cell holds the reason.
				row["Open"] = flows
					? DetailsCell.Number(baffle.PercentOpenArea.Value, DetailsRules.Format(baffle.PercentOpenArea.Value))
					: DetailsCell.NotApplicable("This baffle blocks air.");
			}
		}

		private void buildOpenings(DetailsSheet sheet, HashSet<string> members, string heading, IEnumerable<ICommBase> objects)
		{
			sheet.Heading = heading;
			sheet.Intro = EditIntro;
			sheet.Columns.Add(percent("Open", "Open area"));
			foreach (var comm in objects.Where(c => inGroup(c, members)))
			{
				// Objects that atom gives no open-area value for are left out with no row.
				var value = atom(comm, "Open");
				if (value == null)
					continue;
				var row = addRow(sheet, comm, comm.Name);
				if (comm is Diffuser)
					row["Name"] = label((comm as Diffuser).GetExportName(Context), "The name the solver gets. Rename a diffuser in its own editor.");
				row["Open"] = DetailsCell.Number(value.Value, DetailsRules.Format(value.Value));
			}
		}

		private void buildVelocityIOs(DetailsSheet sheet, HashSet<string> members)
		{
			sheet.Heading = "Air inlets and outlets";
			sheet.Intro = EditIntro;
			var container = VelContainer.GetInstance();
			// The shared inlet and outlet list is brought into line with the container's objects
			// by name.
			DetailsRules.SyncOrder(container.velocityIOList, ((VelocityIOContainer)CoolSimDocument.GetCommChildrenByType("VelocityIOContainer", true)[0]).OfType<VelocityIO>().ToList(), v => v.Name);
			sheet.Columns.Add(number("Airflow", "Airflow", m_quantityCostant.VolumeFlowRate));
			sheet.Columns.Add(number("Temperature", "Air temperature", m_quantityCostant.Temperature));
			foreach (var io in container.velocityIOList.Where(v => inGroup(v, members)))
			{
				var row = addRow(sheet, io, io.Name);
				// Both values are editable and converted through their columns' quantities.
				row["Airflow"] = cell(sheet, io.GUID, "Airflow", io.AirFlowRate);
				row["Temperature"] = cell(sheet, io.GUID, "Temperature", io.AirTemperature);
			}
		}

		/// <summary>One line per run of CRAC Parameter Variation: how many units are on, and their total airflow and supply temperature.</summary>
		private void buildRuns(DetailsSheet sheet)
		{
			sheet.Heading = "Parameter variation runs";
			sheet.Intro = "Each run of CRAC Parameter Variation: how many cooling units are on, their total airflow and their supply temperature. Change the runs in CRAC Parameter Variation.";
			// ReadOnly makes setCells refuse every edit on this sheet.
			sheet.ReadOnly = true;
			sheet.Columns.Add(text("On", "Units on"));
			sheet.Columns.Add(number("Airflow", "Total airflow", m_quantityCostant.VolumeFlowRate));
			sheet.Columns.Add(number("Supply", "Supply temperature", m_quantityCostant.Temperature));
			// Without the CRAC Parameter Variation package the sheet keeps its columns and has no
			// rows.
			var container = m_app.CurrentContext.CurrentPackage["CRAC Parameter Variation"] as CracFailureAnalysisComm;
			if (container == null)
				return;
			foreach (var run in container.RunDataContainer.OfType<CFARunContainer>())
			{
				var units = run.OfType<CPVDataContainer>().ToList();
				var on = units.Where(u => u.CracOn.Value).ToList();
				// Rows are built here rather than through addRow, so runs never enter m_objects.
				var row = new DetailsRow { Guid = run.GUID };
				// The Name cell holds the run label, worked out from the run's index in its
				// parent.
				row["Name"] = DetailsCell.Label(CracFailureAnalysisEditor.RunLabel(run.GetIndexInParent()));
				// For example, 3 units on out of 5 shows "3 of 5".
				row["On"] = DetailsCell.Label(on.Count + " of " + units.Count);
				// The sum covers only the units that are on, so it is 0 when none are on.
				row["Airflow"] = number(on.Sum(u => u.FlowRate.Value), m_quantityCostant.VolumeFlowRate);
				// Temperatures are rounded to one decimal before comparing: 18.04 and 17.96 both
				// round to 18.0 and count as one value. The cell then shows the first unit's
				// unrounded value.
				var supplies = on.Select(u => Math.Round(u.SupplyTemperature.Value, 1)).Distinct().ToList();
				if (on.Count == 0)
					row["Supply"] = DetailsCell.NotApplicable("No unit is on in this run.");
				else if (supplies.Count > 1)
					row["Supply"] = DetailsCell.NotApplicable("Differs between the units that are on.");
				else
					row["Supply"] = number(on[0].SupplyTemperature.Value, m_quantityCostant.Temperature);
				sheet.Rows.Add(row);
			}
		}

		private DetailsRow addRow(DetailsSheet sheet, ICommBase comm, string name)
		{
			// The object must carry a GUID; the cast throws if it does not. The GUID is both the
			// row key and the key into m_objects.
			var guid = ((IGuidComm)comm).GUID;
			var row = new DetailsRow { Guid = guid };
			row["Name"] = DetailsCell.Label(name);
			m_objects[guid] = comm;
			sheet.Rows.Add(row);
			return row;
		}

		private DetailsCell cell(DetailsSheet sheet, string guid, string key, DoubleComm value)
		{
			// The column must already be on the sheet. One with no quantity, such as a percent,
			// shows the raw value; otherwise the object's own quantity takes precedence over the
			// column's.
			var column = sheet.Column(key);
			if (column.Quantity == null)
				return DetailsCell.Number(value.Value, DetailsRules.Format(value.Value));
			return number(value.Value, string.IsNullOrEmpty(value.Quantity) ? column.Quantity : value.Quantity);
		}

		private DetailsCell number(double value, string quantity)
		{
			// Units are the user's preferred units for the quantity, or "" when there are none.
			var units = preferredUnits(quantity);
			// The display string ends with the unit; DetailsCell puts it in its own column, so it is taken off here.
			var shown = CoolSimApplication.GetDisplayStringForUnits(value, quantity, units, Context);
			// For example "21.3 °C" with units "°C" becomes "21.3"; text that does not end in a
			// space and the units is left as it is.
			if (!string.IsNullOrEmpty(units) && shown.EndsWith(" " + units, StringComparison.Ordinal))
				shown = shown.Substring(0, shown.Length - units.Length - 1);
			// The cell's number is converted to preferred units too, so it matches the text and
			// the limits set by floored.
			return DetailsCell.Number(toShown(value, quantity), shown);
		}

		private DetailsColumn number(string key, string label, string quantity)
		{
			var units = preferredUnits(quantity);
			// Remembered per column key so withoutTypedUnit can strip these units from typed text.
			m_units[key] = units;
			return new DetailsColumn { Key = key, Label = label, Numeric = true, Quantity = quantity, Unit = unitLabel(units) };
		}

		private DetailsColumn floored(DetailsColumn column, double below, double to)
		{
			// Both limits are converted from base units to display units; a column with no
			// quantity keeps them as given.
			column.FloorBelow = toShown(below, column.Quantity);
			column.FloorTo = toShown(to, column.Quantity);
			return column;
		}

		private static DetailsColumn percent(string key, string label)
		{
			// No quantity is set, so percent values are never converted.
			return new DetailsColumn { Key = key, Label = label, Numeric = true, Unit = "%", Min = 0, Max = 100 };
		}

		private static DetailsColumn count(string key, string label)
		{
			return new DetailsColumn { Key = key, Label = label, Numeric = true };
		}

		private static DetailsColumn text(string key, string label)
		{
			return new DetailsColumn { Key = key, Label = label };
		}

		private static DetailsCell label(string text, string why)
		{
			return DetailsCell.Label(text).Locked(why);
		}

		private static string methodName(CracCoolingMethod method)
		{
			// SupplyTemperature, and any method not listed, falls to the default name.
			switch (method)
			{
				case CracCoolingMethod.CoolingCapacity: return "Cooling capacity";
				case CracCoolingMethod.TemperatureDrop: return "Temperature drop";
				case CracCoolingMethod.PerformanceData: return "Performance data";
				default: return "Supply temperature";
			}
		}

		private static string methodPhrase(CracCoolingMethod method)
		{
			// For example, TemperatureDrop gives "its temperature drop".
			return "its " + methodName(method).ToLowerInvariant();
		}

		private static string unitLabel(string units)
		{
			return DetailsRules.UnitLabel(units);
		}

		private const string methodChangeToolTip = "Change how a unit is set in its own editor.";

		#endregion

		#region Units and quantities

		private string preferredUnits(string quantity)
		{
			// An empty quantity, or one with no preferred units, gives "", which the converters
			// and number treat as "no units".
			return string.IsNullOrEmpty(quantity) ? "" : (CoolSimApplication.GetPreferredUnitsForQuantity(quantity, Context) ?? "");
		}

		private double toShown(double value, string quantity)
		{
			// Values with no quantity, such as percents and counts, pass through unchanged.
			if (string.IsNullOrEmpty(quantity))
				return value;
			var manager = UnitsManager.Instance;
			// Converts from the quantity's base units to preferred units; toBase below does the
			// reverse, so a value survives the round trip up to rounding.
			return manager.ConvertDouble(value, quantity, manager.GetQuantityBaseUnits(quantity), preferredUnits(quantity));
		}

		private double toBase(double value, string quantity)
		{
			if (string.IsNullOrEmpty(quantity))
				return value;
			var manager = UnitsManager.Instance;
			return manager.ConvertDouble(value, quantity, preferredUnits(quantity), manager.GetQuantityBaseUnits(quantity));
		}

		/// <summary>The quantity a value was shown in, which is the blanket quantity of its column unless the object has its own.</summary>
		private string cellQuantity(string guid, string key)
		{
			// A missing column, or one with no quantity, gives null, so toBase leaves the value
			// unchanged.
			var column = m_sheet.Column(key);
			if (column == null || column.Quantity == null)
				return null;
			string own = null;
			// Follows the same precedence as cell(): the object's own quantity first, else the
			// column's, so a value converts back in the units it was shown in.
			if (m_objects.TryGetValue(guid, out var comm))
				own = atom(comm, key)?.Quantity;
			return string.IsNullOrEmpty(own) ? column.Quantity : own;
		}

		/// <summary>The value a cell was shown in, back in the base units the model stores it in.</summary>
		private double baseValue(string guid, string key, DetailsCell cell)
		{
			// A cell with no value converts as 0.
			return toBase(cell.Value.GetValueOrDefault(), cellQuantity(guid, key));
		}

		#endregion

		#region Reading the model

		/// <summary>The double that a column of this object's sheet sets.</summary>
		private static DoubleComm atom(ICommBase comm, string key)
		{
			// Maps a column key to the model value it edits, per object type. Keys such as Name,
			// Method, Racks, Tiles, and Airflow for rack rows and PDUs give null, so Apply skips
			// them.
			switch (comm)
			{
				case Crac c:
					switch (key)
					{
						case "Capacity": return c.CoolingCapacity;
						case "Drop": return c.TemperatureDrop;
						case "Supply": return c.SupplyTemperature;
						case "Thermostat": return c.ThermostatTemperature;
						case "Airflow": return c.FlowRate;
					}
					return null;
				case SupplementalCooler s:
					switch (key)
					{
						case "Capacity": return s.CoolingCapacity;
						case "Drop": return s.TempDrop;
						case "Supply": return s.SupplyTemp;
						case "Thermostat": return s.ThermostatTemperature;
						case "Airflow": return s.FlowRate;
					}
					return null;
				case RackRow r:
					switch (key)
					{
						case "Heat": return r.HeatLoad;
						case "Rise": return r.TempRiseExpected;
						case "Liquid": return r.HeatRejectedByLiquid;
					}
					return null;
				case PDU p:
					switch (key)
					{
						case "Heat": return p.HeatLoad;
						case "Rise": return p.DeltaT;
					}
					return null;
				case TileRow t:
					if (key == "Open") return t.PercentOpenAreaPerTile;
					return null;
				case Baffle b:
					if (key == "Open") return b.PercentOpenArea;
					return null;
				case Grill g:
					if (key == "Open") return g.PercentOpenArea;
					return null;
				case Cutout c:
					if (key == "Open") return c.PercentOpenArea;
					return null;
				case Diffuser d:
					if (key == "Open") return d.PercentOpenArea;
					return null;
				case VelocityIO v:
					switch (key)
					{
						case "Airflow": return v.AirFlowRate;
						case "Temperature": return v.AirTemperature;
					}
					return null;
				default:
					return null;
			}
		}

		/// <summary>Whether CRAC Parameter Variation is in use, so that it sets values per run.</summary>
		private bool parameterVariationOn()
		{
			try
			{
				// The package must be a CracFailureAnalysisComm with its flag on; any exception
				// while looking counts as off.
				return m_app.CurrentContext.CurrentPackage["CRAC Parameter Variation"] is CracFailureAnalysisComm cfa && cfa.UseCracFailureAnalysis;
			}
			catch (Exception)
			{
				return false;
			}
		}

		/// <summary>The GUID of every object that is in this group.</summary>
		private HashSet<string> groupMembers()
		{
			var members = new HashSet<string>();
			// Each group item's data path is resolved to an object, and only objects that carry a
			// GUID are added.
			foreach (IGeometryGroup item in m_group.GetAllItems())
				if (Context.CurrentRootDocument.FindObject<ICommBase>(item.DataPath.Value, Context) is IGuidComm guid)
					members.Add(guid.GUID);
			return members;
		}

		/// <summary>Whether an object counts as in the group: it, one of its parents, one of its racks, or one of its tiles.</summary>
		private bool inGroup(ICommBase comm, HashSet<string> members)
		{
			// A null set means there is no group, so everything counts as in it.
			if (members == null)
				return true;
			var here = comm;
			// The object itself and then up to 19 geometry parents are checked; the walk stops
			// early at an object with no parent or one that is not geometry.
			for (var i = 0; here != null && i < MaxAncestors; i++, here = (here as IGeometryComm)?.GetGeometryParent(Context))
				if (here is IGuidComm guid && members.Contains(guid.GUID))
					return true;
			// A rack row under a group that holds its racks, and a tile row under one that holds its tiles.
			var group = comm is RackRow rackRow ? rackRow.Racks
			    : comm is TileRow tileRow ? tileRow.Tiles
			    : Enumerable.Empty<ICommBase>();
			// For example, a rack row is in a group that holds only some of its racks, even though
			// neither the row nor its parents are.
			return group.Any(p => p is IGuidComm child && members.Contains(child.GUID));
		}
		#endregion

		#region Applying changes

		/// <summary>Holds the cells that are asked for, to be seen on the table until they are applied.</summary>
		private void setCells(List<DetailsEdit> edits)
		{
			var problems = new List<string>();
			string note = null;
			var notTyped = 0;
			foreach (var edit in edits)
			{
				// An edit is refused when the column or cell is missing, the sheet is read-only,
				// the column is computed or the cell is not editable; refusals are only counted.
				var column = m_sheet.Column(edit.Key);
				var row = m_sheet.Row(edit.Guid)?[edit.Key];
				if (column == null || row == null || m_sheet.ReadOnly || column.Computed || !row.Editable) // not editable or not changeable
				{
					notTyped++;
					continue;
				}
				if (edit.Key == "Name")
				{
					// Example: " A/B, C " trims to "A/B, C" and becomes "A_B_ C", and the note is
					// set once however many names needed it.
					var pasted = (edit.Text ?? "").Trim();
					if (pasted.Contains("/") || pasted.Contains(","))
					{
						pasted = pasted.Replace("/", "_").Replace(",", "_");
						note = note ?? "A name cannot hold “/” or “,”; they were changed to “_”.";
					}
					var comm = m_objects[edit.Guid];
					// Sibling names include their pending renames, so two pending renames in one
					// container are checked against each other; an empty result means the name
					// passed.
					var prob = DetailsRules.CheckName(pasted, row.Text, siblingNames(comm));
					// The object's own name check runs only when the shared check found nothing.
					if (prob.Length == 0 && !comm.IsValidObjectName(pasted))
						prob = "“" + pasted + "” cannot be used as a name.";
					if (prob.Length > 0)
						problems.Add(prob);
					else
						m_changes.Set(edit.Guid, edit.Key, row, DetailsCell.Label(pasted));
					continue;
				}
				// A unit typed after the number is stripped before checking, and the checked value
				// is in display units.
				var check = DetailsRules.Check(column, withoutTypedUnit(edit.Text, column));
				if (!check.Ok)
				{
					problems.Add(check.Problem);
					continue;
				}
				// Only the first note from any edit is kept.
				if (note == null && check.Note.Length > 0)
					note = check.Note;
				// Stored as the checked number and its formatted text; Apply later converts it
				// back to base units.
				m_changes.Set(edit.Guid, edit.Key, row, DetailsCell.Number(check.Value, DetailsRules.Format(check.Value)));
			}
			var parts = new List<string>();
			// Only the first problem is spelled out: three problems show as the first followed by
			// " (+2 more)".
			if (problems.Count > 0)
				parts.Add(problems[0] + (problems.Count > 1 ? " (+" + (problems.Count - 1) + " more)" : ""));
			if (note != null)
				parts.Add(note);
			if (notTyped > 0)
				parts.Add(notTyped + (notTyped == 1 ? " cell cannot be typed into and was left as it was." : " cells cannot be typed into and were left as they were."));
			// The message is marked as a problem only when an edit was refused by a check, not
			// just for cells that could not be typed into.
			publish(string.Join(" ", parts), problems.Count > 0);
		}

		/// <summary>The text with the column's preferred unit taken off the end of it, in case a value was typed with its unit in it.</summary>
		private string withoutTypedUnit(string text, DetailsColumn column)
		{
			var t = (text ?? "").Trim();
			// Units are stripped only when they differ from the column's label and the text does
			// not already end in that label; for example, "12 X" with preferred units "X" and
			// another label becomes "12".
			if (m_units.TryGetValue(column.Key, out var units))
				if (units.Length > 0 && units != column.Unit && !t.EndsWith(column.Unit, StringComparison.OrdinalIgnoreCase) && t.EndsWith(units, StringComparison.OrdinalIgnoreCase))
					t = t.Substring(0, t.Length - units.Length).TrimEnd();
			return t;
		}

		/// <summary>The names the other objects in the same container would be changed to, pending or in the model.</summary>
		private IEnumerable<string> siblingNames(ICommBase comm)
		{
			// The names are produced lazily; an object with no parent yields none.
			if (comm.Parent == null)
				yield break;
			foreach (ICommBase sibling in comm.Parent)
			{
				if (sibling == comm)
					continue;
				// A sibling's pending rename takes precedence over its current name.
				var pending = sibling is IGuidComm guid ? m_changes.Get(guid.GUID, "Name") : null;
				yield return pending != null ? pending.Text : sibling.Name;
			}
		}

		/// <summary>Writes the pending cells to the model.</summary>
		private void applyChanges()
		{
			// With nothing pending only a message is published, and m_applied is left unchanged.
			if (m_changes.Count == 0)
			{
				publish("There are no changes to apply.", false);
				return;
			}
			var room = ((CoolSimDoc)Context.CurrentRootDocument).GetRoom();
			var edits = m_changes.All().ToList();
			// Objects are handled in the order their first pending edit appears.
			var objects = edits.Select(ab => ab.Guid).Distinct().ToList();
			var skipped = new List<string>();
			var failed = new List<string>();
			var applied = 0;
			var changed = 0;
			foreach (var guid in objects)
			{
				// A GUID with no object is skipped without being counted or reported.
				if (!m_objects.TryGetValue(guid, out var comm))
					continue;
				var name = comm.Name;
				var anyApplied = false;
				try
				{
					foreach (var edit in edits.Where(ab => ab.Guid == guid))
					{
						if (edit.Key == "Name")
						{
							// The model may alter the name on assignment; a difference is reported
							// rather than treated as a failure.
							comm.Name = edit.Cell.Text;
							if (comm.Name != edit.Cell.Text)
								skipped.Add("“" + edit.Cell.Text + "” was saved as “" + comm.Name + "”.");
							// A rename counts as a change but does not set anyApplied, so a rename
							// alone does not trigger refresh.
							applied++;
							continue;
						}
						var target = atom(comm, edit.Key);
						// A key with no model value is skipped without being counted.
						if (target == null)
							continue;
						// Converted back with the same quantity the value was shown in, so a value
						// typed in preferred units is stored in base units.
						target.Value = toBase(edit.Cell.Value.GetValueOrDefault(), cellQuantity(guid, edit.Key));
						anyApplied = true;
						applied++;
					}
					// refresh runs once per object, after all of its values are written.
					if (anyApplied)
						refresh(comm, room);
					// Every object that got through without an exception is counted, even when all
					// its keys were skipped.
					changed++;
				}
				catch (Exception ex)
				{
					// An exception stops the remaining edits of that object; values already
					// written to it stay, and the other objects still go on.
					failed.Add(name + ": " + ex.Message);
				}
			}
			// Applied and cleared even when some objects failed; their edits are not kept pending.
			m_applied = true;
			ExitType = EndType.Ok;
			m_changes.Clear();
			// Rebuild in the order the rows are shown in now.
			build(m_sheet.Rows.Select(r => r.Guid).ToList());
			// For example, three edits on two objects give "Applied 3 changes to 2 objects."
			var message = "Applied " + applied + (applied == 1 ? " change" : " changes") + " to " + changed + (changed == 1 ? " object." : " objects.");
			if (skipped.Count > 0)
				message += " " + string.Join(" ", skipped);
			if (failed.Count > 0)
				message += " Not applied: " + string.Join("; ", failed);
			publish(message, failed.Count > 0);
		}

		/// <summary>Brings the derived values of a changed object up to date.</summary>
		private void refresh(ICommBase comm, Room room)
		{
			// A rack row is refreshed only when it is set row-wide by heat load; in other cases
			// nothing is done for it.
			if (comm is RackRow r)
			{
				if (!r.IndividualRackSpecification.Value && r.ThermalSpecification == RackThermalSpecification.HeatLoad)
					r.RefreshRackValue(room);
			}
			else if (comm is PDU p)
				p.RefreshPDUValues(room);
			else if (comm is TileRow t)
			{
				// Tile rows refresh through the context rather than the room.
				t.RefreshTileValue(Context);
				if (t.Tiles.Count > 0 && !t.IndividualTileSpecification.Value)
				{
					_ = t.PercentOpenArea;
				}
			}
			else if (comm is IGeometryComm geometry)
				geometry.RefreshObject(Context);
		}
		#endregion

		#region Details list

		private void sortData(string key, bool ascending)
		{
			// Sorts what is shown, pending cells included, and puts the model's rows in the same order.
			var sheet = shown();
			// Sorting the overlaid copy means pending values decide the order.
			sheet.Sort(key, ascending);
			// GUIDs must be unique in the sheet, since ToDictionary throws on a repeated key.
			var rows = m_sheet.Rows.ToDictionary(r => r.Guid);
			// The model's rows are put in the sorted copy's order, so pending cells stay out of
			// m_sheet.
			m_sheet.Rows = sheet.Rows.Select(r => rows[r.Guid]).ToList();
			m_sheet.SortKey = sheet.SortKey;
			m_sheet.SortAscending = sheet.SortAscending;
			// The order is also pushed into the shared list for the kind.
			keepReportOrder();
			publish(null, false);
		}

		/// <summary>Puts the model's own lists in the order the sheet now shows, without changing which objects are in them.</summary>
		private void keepReportOrder()
		{
			// Grilles, diffusers, supplemental coolers and runs have no case here, so for them
			// only the sheet order changes.
			switch (m_kind)
			{
				case "CRAC": DetailsRules.ReorderSubset(CracSortContainer.GetInstance().ItemList, sheetOrder<Crac>()); break;
				case "RACK": DetailsRules.ReorderSubset(RackSortContainer.GetInstance().ItemList, sheetOrder<RackRow>()); break;
				case "PDU": DetailsRules.ReorderSubset(HDUSortContainer.GetInstance().PDUList, sheetOrder<PDU>()); break;
				case "TILE": DetailsRules.ReorderSubset(TileSortContainer.GetInstance().TileList, sheetOrder<TileRow>()); break;
				case "BAFFLE": DetailsRules.ReorderSubset(BaffleSortContainer.GetInstance().baffleList, sheetOrder<Baffle>()); break;
				case "CABLE": DetailsRules.ReorderSubset(CableSortContainer.GetInstance().CutOutList, sheetOrder<Cutout>()); break;
				case "VelocityIO": DetailsRules.ReorderSubset(VelContainer.GetInstance().velocityIOList, sheetOrder<VelocityIO>()); break;
			}
		}

		private List<T> sheetOrder<T>() where T : class
		{
			// Objects in sheet order; rows with no object, or whose object is of another type, are
			// dropped.
			return m_sheet.Rows.Select(r => m_objects.TryGetValue(r.Guid, out var comm) ? comm as T : null).Where(c => c != null).ToList();
		}
		#endregion

		#region Window and list events

		/// <summary>Opens the object's own editor: Rack Builder for a rack row, with its racks selected, or the editor of a tile row.</summary>
		private void editComponent(string guid)
		{
			// Only objects in m_objects that are geometry can be opened.
			if (!m_objects.TryGetValue(guid, out var comm) || !(comm is IGeometryComm geometry))
				return;
			// The existing "Component" item is saved so the finally block can put it back after
			// the editor is done.
			var previous = Context.HasDataItem("Component") ? Context.GetDataItem("Component") : null;
			try
			{
				Context.AddDataItem("Component", geometry);
				if (geometry is RackRow)
				{
					// The row's racks are selected first, so Rack Builder opens with them
					// selected.
					foreach (var rack in geometry.GetGeometryChildren<IGeometryComm>(Context))
						Context.CurrentApplication.AppSpec.SelectObject(rack.GUID, Context);
					new Welvoro.CoolSim.Forms.RackBuilder(Context).Load();
				}
				else if (geometry is TileRow)
				{
					var doc = (IGeometryDocument)Context.CurrentRootDocument;
					((GraphicsComm)((IContainerComm)Context.CurrentApplication)["GraphicsEngine"]).OpenEditor(doc, geometry, Context);
				}
			}
			finally
			{
				// "Component" is removed if there was none before; otherwise the earlier value is
				// restored, even when the editor throws.
				if (previous == null)
					Context.RemoveDataItem("Component");
				else
					Context.AddDataItem("Component", previous);
			}
			// Counts as applied, so closing reports Ok, and reload reads whatever the editor
			// changed while keeping pending edits.
			m_applied = true;
			ExitType = EndType.Ok;
			reload();
		}

		/// <summary>Rebuilds the sheet from the model after a change made somewhere else, keeping any cells the user was part-way through changing.</summary>
		private void reload()
		{
			// The pending edits are copied before the rebuild because they are re-laid against the
			// new cells afterwards.
			var kept = m_changes.All().ToList();
			try
			{
				// Rebuilds in the current shown order; new objects go after the rows already
				// shown.
				build(m_sheet.Rows.Select(r => r.Guid).ToList());
			}
			catch (Exception ex)
			{
				// On failure the pending edits are left as they were, since m_changes has not yet
				// been cleared.
				publish("The details could not be read again: " + ex.Message, true);
				return;
			}
			m_changes.Clear();
			var shown = 0;
			foreach (var change in kept)
			{
				// For example, a pending edit on an object that was deleted finds no row and is
				// dropped.
				var row = m_sheet.Row(change.Guid)?[change.Key];
				// The cell is gone or can no longer be typed into.
				if (row == null || !row.Editable || (m_sheet.Column(change.Key)?.Computed ?? false))
				{
					shown++;
					continue;
				}
				// Stored against the rebuilt cell, so the "Changed from" text shows the model's
				// current value.
				m_changes.Set(change.Guid, change.Key, row, change.Cell);
			}
			// The count of dropped edits is reported as a problem; with none the message is
			// cleared.
			publish(shown == 0 ? null : shown + (shown == 1 ? " change no longer had a cell to go in and was dropped." : " changes no longer had a cell to go in and were dropped."),
			    shown > 0);
		}
		#endregion

		#region Old entry points

		/// <summary>
		/// Builds a plain table of the cooling units, rack rows or PDUs, for the whole model or for the group
		/// that is the current component.
		/// </summary>
		public DataTable createTable(string component)
		{
			var table = new DataTable();
			// The first column is always "Name"; the builders add the rest.
			table.Columns.Add("Name", typeof(string));
			// The group case applies when the context's "Component" is a GeometryGroup, which is a
			// different item from the one Load reads.
			var forGroup = Context.GetDataItem("Component") is GeometryGroup;
			List<string> disableColumns;
			Dictionary<int, int> hiperLinkedCells;
			switch (component)
			{
				case "CRAC":
					table.TableName = "CRAC";
					if (forGroup)
						createCRACTableForGroup(table, out disableColumns, out hiperLinkedCells);
					else
						createCRACTable(table, out disableColumns, out hiperLinkedCells);
					break;
				case "RACK":
					table.TableName = "RACK";
					// Rack tables are always built with the overall airflow column.
					if (forGroup)
						createRackTableForGroup(table, out disableColumns, out hiperLinkedCells, true);
					else
						createRackTable(table, out disableColumns, out hiperLinkedCells, true);
					break;
				case "PDU":
					table.TableName = "PDU";
					if (forGroup)
						createPDUTableForGroup(table, out disableColumns, out hiperLinkedCells);
					else
						createPDUTable(table, out disableColumns, out hiperLinkedCells);
					break;
				default:
					// Any other kind gives null instead of a table.
					return null;
			}
			return table;
		}

		private void createCRACTable(DataTable dataTable, out List<string> disableColumns, out Dictionary<int, int> hiperLinkedCells)
		{
			hiperLinkedCells = new Dictionary<int, int>();
			disableColumns = new List<string>();
			var cracs = CracSortContainer.GetInstance();
			var container = (CracContainer)CoolSimDocument.GetCommChildrenByType("CracContainer", true)[0];
			try
			{
				// Walks backwards so RemoveAt does not shift entries not yet visited; entries
				// whose name is not in the container are removed.
				for (var i = cracs.Count - 1; i >= 0; i--)
				{
					var crac = cracs[i];
					if (!container.Contains(crac.Name))
						cracs.ItemList.RemoveAt(i);
				}
				// Units missing from the list are added at the end; units already listed replace
				// the same-named entry in place, so the list holds the container's instances.
				foreach (Crac crac in (DocumentComm)container)
				{
					if (cracs.NotContain(crac))
					{
						cracs.AddCrac(crac);
						continue;
					}
					foreach (var listed in cracs.ItemList)
					{
						if (crac.Name == listed.Name)
						{
							var at = cracs.ItemList.IndexOf(listed);
							cracs.ItemList.RemoveAt(at);
							cracs.ItemList.Insert(at, crac);
							break;
						}
					}
				}
			}
			catch (Exception)
			{
				// Any failure while syncing surfaces as an exception with the message "Not Found".
				throw new Exception("Not Found");
			}
			// Column names come from Headers; the captions are fixed text.
			dataTable.Columns.Add(m_headerconstants.CRACCoolingCapacityHeader).Caption = "Cooling Capacity";
			dataTable.Columns.Add(m_headerconstants.CRACTemperatureDropHeader).Caption = "Temperature Drop";
			dataTable.Columns.Add(m_headerconstants.CRACPerfomanceDataHeader).Caption = "Performance Data";
			dataTable.Columns.Add(m_headerconstants.CRACSupplyTemperatureHeader).Caption = "Supply Temperature";
			dataTable.Columns.Add(m_headerconstants.CRACThermostatTemperatureHeader).Caption = "Thermostat Temperature";
			dataTable.Columns.Add(m_headerconstants.CRACFlowRateHeader).Caption = "Flow Rate";
			dataTable.Columns.Add(m_headerconstants.CRACVFDDataHeader).Caption = "VFD Data";
			dataTable.Columns.Add("GUID");
			// An empty container gives a table with columns and no rows.
			if (container.Count == 0)
				return;
			foreach (var crac in cracs.ItemList)
			{
				var datarow = dataTable.NewRow();
				datarow["Name"] = crac.Name;
				datarow["GUID"] = crac.GUID;
				// Each method fills its own value and, except for supply temperature, the
				// thermostat; supply-temperature units show "-" for the thermostat.
				switch (crac.Method)
				{
					case CracCoolingMethod.CoolingCapacity:
						setRowValue(datarow, crac.CoolingCapacity, m_headerconstants.CRACCoolingCapacityHeader);
						setRowValue(datarow, crac.ThermostatTemperature, m_headerconstants.CRACThermostatTemperatureHeader);
						break;
					case CracCoolingMethod.SupplyTemperature:
						setRowValue(datarow, crac.SupplyTemperature, m_headerconstants.CRACSupplyTemperatureHeader);
						datarow[m_headerconstants.CRACThermostatTemperatureHeader] = "-";
						break;
					case CracCoolingMethod.PerformanceData:
						datarow["Performance Data"] = "Activated";
						setRowValue(datarow, crac.ThermostatTemperature, m_headerconstants.CRACThermostatTemperatureHeader);
						break;
					case CracCoolingMethod.TemperatureDrop:
						setRowValue(datarow, crac.TemperatureDrop, m_headerconstants.CRACTemperatureDropHeader);
						setRowValue(datarow, crac.ThermostatTemperature, m_headerconstants.CRACThermostatTemperatureHeader);
						break;
				}
				// A fan curve shows text instead of the airflow value.
				if (crac.AirFlowSpecificationMethod.Value == (int)AirFlowSpecification.FanCurveGenerator)
					datarow[m_headerconstants.CRACFlowRateHeader] = "Fan Curve Activated";
				else
					setRowValue(datarow, crac.FlowRate, m_headerconstants.CRACFlowRateHeader);
				// VFD data overrides the method's cells: airflow and supply are filled, and the
				// other four show "-".
				if (crac.AirFlowSpecificationMethod.Value == (int)AirFlowSpecification.VFDDataGenerator)
				{
					datarow["VFD Data"] = "Activated";
					setRowValue(datarow, crac.FlowRate, m_headerconstants.CRACFlowRateHeader);
					setRowValue(datarow, crac.SupplyTemperature, m_headerconstants.CRACSupplyTemperatureHeader);
					datarow[m_headerconstants.CRACCoolingCapacityHeader] = "-";
					datarow[m_headerconstants.CRACThermostatTemperatureHeader] = "-";
					datarow[m_headerconstants.CRACTemperatureDropHeader] = "-";
					datarow[m_headerconstants.CRACPerfomanceDataHeader] = "-";
				}
				// Any cell still empty is filled with "-" before the row is added.
				autoFillRemainingDataInTable(dataTable, datarow);
				dataTable.Rows.Add(datarow);
			}
		}

		private void createCRACTableForGroup(DataTable dataTable, out List<string> disableColumns, out Dictionary<int, int> hiperLinkedCells)
		{
			hiperLinkedCells = new Dictionary<int, int>();
			disableColumns = new List<string>();
			var group = Context.GetDataItem("Component") as GeometryGroup;
			var cracs = new List<ICommBase>();
			// Only geometry objects of type "Crac" are taken, in the order the group lists them,
			// with no sync of the shared list.
			foreach (IGeometryGroup item in group.GetAllItems())
			{
				var comm = Context.CurrentRootDocument.FindObject<ICommBase>(item.DataPath.Value, Context);
				if (comm is IGeometryComm && comm.ObjectType == "Crac")
					cracs.Add(comm);
			}
			dataTable.Columns.Add(m_headerconstants.CRACCoolingCapacityHeader).Caption = "Cooling Capacity";
			dataTable.Columns.Add(m_headerconstants.CRACTemperatureDropHeader).Caption = "Temperature Drop";
			dataTable.Columns.Add(m_headerconstants.CRACPerfomanceDataHeader).Caption = "Performance Data";
			dataTable.Columns.Add(m_headerconstants.CRACSupplyTemperatureHeader).Caption = "Supply Temperature";
			dataTable.Columns.Add(m_headerconstants.CRACThermostatTemperatureHeader).Caption = "Thermostat Temperature";
			dataTable.Columns.Add(m_headerconstants.CRACFlowRateHeader).Caption = "Flow Rate";
			dataTable.Columns.Add(m_headerconstants.CRACVFDDataHeader).Caption = "VFD Data";
			dataTable.Columns.Add("GUID");
			if (cracs.Count == 0)
				return;
			foreach (Crac crac in cracs)
			{
				var datarow = dataTable.NewRow();
				datarow["Name"] = crac.Name;
				datarow["GUID"] = crac.GUID;
				switch (crac.Method)
				{
					case CracCoolingMethod.CoolingCapacity:
						setRowValue(datarow, crac.CoolingCapacity, m_headerconstants.CRACCoolingCapacityHeader);
						setRowValue(datarow, crac.ThermostatTemperature, m_headerconstants.CRACThermostatTemperatureHeader);
						break;
					case CracCoolingMethod.SupplyTemperature:
						setRowValue(datarow, crac.SupplyTemperature, m_headerconstants.CRACSupplyTemperatureHeader);
						datarow[m_headerconstants.CRACThermostatTemperatureHeader] = "-";
						break;
					case CracCoolingMethod.PerformanceData:
						datarow["Performance Data"] = "Activated";
						setRowValue(datarow, crac.ThermostatTemperature, m_headerconstants.CRACThermostatTemperatureHeader);
						break;
					case CracCoolingMethod.TemperatureDrop:
						setRowValue(datarow, crac.TemperatureDrop, m_headerconstants.CRACTemperatureDropHeader);
						setRowValue(datarow, crac.ThermostatTemperature, m_headerconstants.CRACThermostatTemperatureHeader);
						break;
				}
				if (crac.AirFlowSpecificationMethod.Value == (int)AirFlowSpecification.FanCurveGenerator)
					datarow[m_headerconstants.CRACFlowRateHeader] = "Fan Curve Activated";
				else
					setRowValue(datarow, crac.FlowRate, m_headerconstants.CRACFlowRateHeader);
				if (crac.AirFlowSpecificationMethod.Value == (int)AirFlowSpecification.VFDDataGenerator)
				{
					datarow["VFD Data"] = "Activated";
					setRowValue(datarow, crac.FlowRate, m_headerconstants.CRACFlowRateHeader);
					setRowValue(datarow, crac.SupplyTemperature, m_headerconstants.CRACSupplyTemperatureHeader);
					datarow[m_headerconstants.CRACCoolingCapacityHeader] = "-";
					datarow[m_headerconstants.CRACThermostatTemperatureHeader] = "-";
					datarow[m_headerconstants.CRACTemperatureDropHeader] = "-";
					datarow[m_headerconstants.CRACPerfomanceDataHeader] = "-";
				}
				autoFillRemainingDataInTable(dataTable, datarow);
				dataTable.Rows.Add(datarow);
			}
		}

		private void createRackTable(DataTable dataTable, out List<string> disableColumns, out Dictionary<int, int> hiperLinkedCells, bool neadOverall = false)
		{
			hiperLinkedCells = new Dictionary<int, int>();
			disableColumns = new List<string>();
			var rows = RackSortContainer.GetInstance();
			var container = (RackRowContainer)CoolSimDocument.GetCommChildrenByType("RackRowContainer", true)[0];
			try
			{
				// The same backward-removal and same-name replacement as for cooling units,
				// applied to the shared rack-row list.
				for (var i = rows.Count - 1; i >= 0; i--)
				{
					var rackRow = rows[i];
					if (!container.Contains(rackRow.Name))
						rows.ItemList.RemoveAt(i);
				}
				foreach (RackRow rackRow in (DocumentComm)container)
				{
					if (rows.NotContain(rackRow))
					{
						rows.AddRack(rackRow);
						continue;
					}
					foreach (var listed in rows.ItemList)
					{
						if (rackRow.Name == listed.Name)
						{
							var at = rows.ItemList.IndexOf(listed);
							rows.ItemList.RemoveAt(at);
							rows.ItemList.Insert(at, rackRow);
							break;
						}
					}
				}
			}
			catch (Exception)
			{
				throw new Exception("Not Found");
			}
			dataTable.Columns.Add(m_headerconstants.RackRowHeatLoadHeader).Caption = "Heat Load";
			dataTable.Columns.Add(m_headerconstants.RackRowExpectedTemperatureRiseHeader).Caption = "Expected Temperature Rise";
			dataTable.Columns.Add("GUID");
			// Heat going to liquid cooling, stored as a raw number.
			dataTable.Columns.Add("Heat Rejected");
			if (neadOverall)
				dataTable.Columns.Add(m_headerconstants.RackrowFlowRateOverall);
			else
			{
				dataTable.Columns.Add(m_headerconstants.RackRowFlowRatePerRackHeader).Caption = "Flow Rate Per RACK";
				disableColumns.Add(m_headerconstants.RackRowFlowRatePerRackHeader);
			}
			foreach (var rackRow in rows.ItemList)
			{
				var datarow = dataTable.NewRow();
				datarow["GUID"] = rackRow.GUID;
				datarow["Name"] = rackRow.Name;
				// Rows set rack by rack get only their name and GUID; the filler turns the other
				// cells into "-".
				if (!rackRow.IndividualRackSpecification.Value)
				{
					setRowValue(datarow, rackRow.HeatLoad, m_headerconstants.RackRowHeatLoadHeader);
					setRowValue(datarow, rackRow.TempRiseExpected, m_headerconstants.RackRowExpectedTemperatureRiseHeader);
					// For example, a heat load of 10 with 30 percent to liquid gives 10 / 100 * 30
					// = 3, in the heat load's stored units and not converted.
					var heatRejected = rackRow.HeatLoad.Value / 100 * rackRow.HeatRejectedByLiquid.Value;
					datarow["Heat Rejected"] = heatRejected;
					if (neadOverall)
						setRowValue(datarow, new DoubleComm(rackRow.OverAllFlowRateValue(), m_quantityCostant.VolumeFlowRate), m_headerconstants.RackrowFlowRateOverall);
					else
						setRowValue(datarow, rackRow.FlowRatePerRack, m_headerconstants.RackRowFlowRatePerRackHeader);
				}
				autoFillRemainingDataInTable(dataTable, datarow);
				// The row's index is read before the row is added, so it is the index the row will
				// take; it is paired with the Name column's ordinal.
				var rowIndex = dataTable.Rows.Count;
				var nameColumn = dataTable.Columns["Name"].Ordinal;
				if (rowIndex < 0 || nameColumn < 0)
					return;
				hiperLinkedCells.Add(rowIndex, nameColumn);
				dataTable.Rows.Add(datarow);
			}
			disableColumns.Add("3");
		}

		private void createRackTableForGroup(DataTable dataTable, out List<string> disableColumns, out Dictionary<int, int> hiperLinkedCells, bool neadOverall = false)
		{
			var group = Context.GetDataItem("Component") as GeometryGroup;
			var racks = new List<ICommBase>();
			// Racks in the group are collected first; their parent rows make up the table.
			foreach (IGeometryGroup item in group.GetAllItems())
			{
				var comm = Context.CurrentRootDocument.FindObject<ICommBase>(item.DataPath.Value, Context);
				if (comm is IGeometryComm && comm.ObjectType == "Rack")
					racks.Add(comm);
			}
			hiperLinkedCells = new Dictionary<int, int>();
			disableColumns = new List<string>();
			var rows = new List<RackRow>();
			// Each parent rack row is listed once, in the order its first rack was found.
			foreach (Rack rack in racks)
			{
				if (rack == null)
					continue;
				var rackRow = rack.GetGeometryParent(Context) as RackRow;
				if (!rows.Contains(rackRow) && rackRow != null)
					rows.Add(rackRow);
			}
			dataTable.Columns.Add(m_headerconstants.RackRowHeatLoadHeader).Caption = "Heat Load";
			dataTable.Columns.Add(m_headerconstants.RackRowExpectedTemperatureRiseHeader).Caption = "Expected Temperature Rise";
			dataTable.Columns.Add("GUID");
			dataTable.Columns.Add("Heat Rejected");
			if (neadOverall)
				dataTable.Columns.Add(m_headerconstants.RackrowFlowRateOverall);
			else
			{
				dataTable.Columns.Add(m_headerconstants.RackRowFlowRatePerRackHeader).Caption = "Flow Rate Per RACK";
				disableColumns.Add(m_headerconstants.RackRowFlowRatePerRackHeader);
			}
			foreach (var rackRow in rows)
			{
				var datarow = dataTable.NewRow();
				datarow["GUID"] = rackRow.GUID;
				datarow["Name"] = rackRow.Name;
				if (!rackRow.IndividualRackSpecification.Value)
				{
					setRowValue(datarow, rackRow.HeatLoad, m_headerconstants.RackRowHeatLoadHeader);
					setRowValue(datarow, rackRow.TempRiseExpected, m_headerconstants.RackRowExpectedTemperatureRiseHeader);
					var heatRejected = rackRow.HeatLoad.Value / 100 * rackRow.HeatRejectedByLiquid.Value;
					datarow["Heat Rejected"] = heatRejected;
					if (neadOverall)
						setRowValue(datarow, new DoubleComm(rackRow.OverAllFlowRateValue(), m_quantityCostant.VolumeFlowRate), m_headerconstants.RackrowFlowRateOverall);
					else
						setRowValue(datarow, rackRow.FlowRatePerRack, m_headerconstants.RackRowFlowRatePerRackHeader);
				}
				autoFillRemainingDataInTable(dataTable, datarow);
				var rowIndex = dataTable.Rows.Count;
				var nameColumn = dataTable.Columns["Name"].Ordinal;
				if (rowIndex < 0 || nameColumn < 0)
					return;
				hiperLinkedCells.Add(rowIndex, nameColumn);
				dataTable.Rows.Add(datarow);
			}
			disableColumns.Add("3");
		}

		private void createPDUTable(DataTable dataTable, out List<string> disableColumns, out Dictionary<int, int> hiperLinkedCells)
		{
			hiperLinkedCells = new Dictionary<int, int>();
			disableColumns = new List<string>();
			var container = HDUSortContainer.GetInstance();
			// Every object whose Type is "PDU" is used.
			var found = CoolSimDocument.GetCommChildrenByType("PDU", true);
			if (found == null)
				throw new Exception("No PDU Container Found!!");
			var pdus = new List<PDU>();
			foreach (var comm in found.Where(lPdu => lPdu.Type == "PDU"))
				pdus.Add((PDU)comm);
			try
			{
				// List entries not among the found PDUs are removed, comparing by reference; then
				// missing ones are added and same-named ones replaced in place.
				for (var i = container.Count - 1; i >= 0; i--)
				{
					var pdu = container.PDUList[i];
					if (!pdus.Contains(pdu))
						container.PDUList.RemoveAt(i);
				}
				foreach (var pdu in pdus)
				{
					if (container.NotContain(pdu))
					{
						container.AddPDU(pdu);
						continue;
					}
					foreach (var listed in container.PDUList)
					{
						if (pdu.Name == listed.Name)
						{
							var at = container.PDUList.IndexOf(listed);
							container.PDUList.RemoveAt(at);
							container.PDUList.Insert(at, pdu);
							break;
						}
					}
				}
			}
			catch (Exception)
			{
				// Any failure while syncing surfaces as an exception with this fixed message.
				throw new Exception("RackRow Not Found");
			}
			dataTable.Columns.Add(m_headerconstants.PDUHeatLoadHeader).Caption = "Heat Load";
			dataTable.Columns.Add(m_headerconstants.PDUFlowRateHeader).Caption = "Flow Rate";
			dataTable.Columns.Add(m_headerconstants.PDUDeltaTHeader).Caption = "DeltaT";
			dataTable.Columns.Add("GUID");
			// The flow column's name is listed in disableColumns.
			disableColumns.Add(m_headerconstants.PDUFlowRateHeader);
			foreach (var pdu in container.PDUList)
			{
				var datarow = dataTable.NewRow();
				datarow["Name"] = pdu.Name;
				datarow["GUID"] = pdu.GUID;
				setRowValue(datarow, pdu.HeatLoad, m_headerconstants.PDUHeatLoadHeader);
				setRowValue(datarow, pdu.FlowRate, m_headerconstants.PDUFlowRateHeader);
				setRowValue(datarow, pdu.DeltaT, m_headerconstants.PDUDeltaTHeader);
				autoFillRemainingDataInTable(dataTable, datarow);
				dataTable.Rows.Add(datarow);
			}
		}

		private void createPDUTableForGroup(DataTable dataTable, out List<string> disableColumns, out Dictionary<int, int> hiperLinkedCells)
		{
			var group = Context.GetDataItem("Component") as GeometryGroup;
			var pdus = new List<ICommBase>();
			// Only geometry objects of type "PDU" in the group are taken, in group order.
			foreach (IGeometryGroup item in group.GetAllItems())
			{
				var comm = Context.CurrentRootDocument.FindObject<ICommBase>(item.DataPath.Value, Context);
				if (comm is IGeometryComm && comm.ObjectType == "PDU")
					pdus.Add(comm);
			}
			hiperLinkedCells = new Dictionary<int, int>();
			disableColumns = new List<string>();
			dataTable.Columns.Add(m_headerconstants.PDUHeatLoadHeader).Caption = "Heat Load";
			dataTable.Columns.Add(m_headerconstants.PDUFlowRateHeader).Caption = "Flow Rate";
			dataTable.Columns.Add(m_headerconstants.PDUDeltaTHeader).Caption = "DeltaT";
			dataTable.Columns.Add("GUID");
			disableColumns.Add(m_headerconstants.PDUFlowRateHeader);
			foreach (PDU pdu in pdus)
			{
				var datarow = dataTable.NewRow();
				datarow["Name"] = pdu.Name;
				datarow["GUID"] = pdu.GUID;
				setRowValue(datarow, pdu.HeatLoad, m_headerconstants.PDUHeatLoadHeader);
				setRowValue(datarow, pdu.FlowRate, m_headerconstants.PDUFlowRateHeader);
				setRowValue(datarow, pdu.DeltaT, m_headerconstants.PDUDeltaTHeader);
				autoFillRemainingDataInTable(dataTable, datarow);
				dataTable.Rows.Add(datarow);
			}
		}

		private void setRowValue(DataRow datarow, DoubleComm comm, string columnName)
		{
			// The display string is cut at its first space, keeping only the number: "21.3 °C"
			// becomes "21.3".
			datarow[columnName] = getDisplayValueWithUnit(comm.Value, comm.Quantity).Split(' ')[0];
		}

		private void autoFillRemainingDataInTable(DataTable dataTable, DataRow datarow)
		{
			// Empty cells, including DBNull ones whose ToString is "", are filled with "-".
			for (var i = 0; i < dataTable.Columns.Count; i++)
				if (datarow[i].ToString() == "")
					datarow[i] = "-";
		}
		#endregion
	}
}
