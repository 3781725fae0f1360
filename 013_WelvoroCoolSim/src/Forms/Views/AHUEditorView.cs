/*
 * A modeless editor form for one air-handling unit: a name box, seven numeric fields and unit or
 * method combo boxes. A controller drives it through HandleCommandEvent, sending a command name
 * and a dictionary. The form reads that dictionary to fill its controls, and "UpdateAndShowDialog"
 * also shows the form. User actions go the other way: each builds a fresh dictionary and sends it
 * through FireViewPropertyChanged under an "Update…" command name. Setting a combo index from code
 * raises that combo's SelectedIndexChanged handler, so filling the form can itself send update
 * commands back out.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.UtilityControls;

namespace Welvoro.CoolSim.Forms.Views
{
	/// <summary>
	/// Holds no data model of its own. The controls are the only state, and every value leaves the
	/// form as text parsed at send time.
	/// </summary>
	public class AHUEditorView : ViewBase
	{
		/// <summary>
		/// Stays null unless the designer adds components, and Dispose releases it only when it is
		/// not null.
		/// </summary>
		private IContainer components = null;

		private TableLayoutPanel tableLayoutPanel1;

		private GroupBox groupBox1;

		private Button buttonRename;

		/// <summary>
		/// Used both as the target of incoming "AHUName" and "CracName" values and as the source of
		/// the name sent by buttonRename_Click.
		/// </summary>
		private TextBox textBoxCracName;

		private Label labelCracName;

		private FlowLayoutPanel flowLayoutPanel1;

		private Button buttonApply;

		private Button buttonCancel;

		private TabControl tabControlThermal;

		private TabPage tabPageThermal;

		private ComboBox comboBoxSupplyAirAvgTemperatureUnit;

		private TextBox textBoxSupplyAirAVgTemperature;

		private Label labelSupplyAirAvgTemperature;

		private ComboBox comboBoxAirFlowRateUnit;

		private TextBox textBoxAirFlowRate;

		private Label labelAirFlowRate;

		private ComboBox comboBoxAirFlowSpecificationMethod;

		private Label labelAirFlowSpecMethod;

		private ComboBox comboBoxReturnAirAvgTemperatureUnit;

		private TextBox textBoxReturnAirAvgTemperature;

		private Label labelReturnAirAvgTemperature;

		private GroupBox groupBoxFanData;

		private ComboBox comboBoxSupplyFanStaticPressureUnit;

		private TextBox textBoxSupplyFanStaticPressure;

		private Label labelSupplyFanStaticPressure;

		private TextBox textBoxSupplyFanEfficiency;

		private Label labelSupplyFanEfficiency;

		private ComboBox comboBoxCoolingCapacityUnit;

		private TextBox textBoxCoolingCapacity;

		private Label labelCoolingCapacity;

		private TextBox textBoxMinimumFanFraction;

		private Label labelMinimumFanFraction;

		private GroupBox groupBoxCracStatus;

		private RadioButton radioButtonFanOnly;

		private RadioButton radioButtonCracOff;

		private RadioButton radioButtonCracOn;

		private Label labelPercentage;

		private Label labelWarning;

		/// <summary>
		/// The context goes to ViewBase. All controls and their event wiring exist only after
		/// InitializeComponent returns, so no command can be handled before then.
		/// </summary>
		public AHUEditorView(ICommContext context) : base(context)
		{
			InitializeComponent();
		}

		/// <summary>
		/// Commands with any other name are ignored. In every case except Invalid and Refresh, null
		/// data makes the key checks in the handler throw.
		/// </summary>
		public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
		{
			switch (args.CommandName)
			{
				case "Invalid":
					invalid();
					break;
				case "Refresh":
					// This calls the parameterless Control.Refresh, which only redraws the form.
					// args.Data is not read here, and the private refresh(data) method is not
					// involved.
					Refresh();
					break;
				case "UpdateAndShowDialog":
					updateAndShowDialog(args.Data);
					break;
				case "ReloadAirFlowSpecMethod":
					reloadAirFlowSpecMethod(args.Data);
					break;
				case "ReloadAirFlowRateUnit":
					reloadAirFlowRateUnit(args.Data);
					break;
				case "ReloadSupplyAirAvgTemperatureUnit":
					reloadSupplyAirAvgTemperatureUnit(args.Data);
					break;
				case "ReloadReturnAirAvgTemperatureUnit":
					reloadReturnAirAvgTemperatureUnit(args.Data);
					break;
				case "ReloadCoolingCapacityUnit":
					reloadCoolingCapacityUnit(args.Data);
					break;
				case "ReloadSupplyFanStaticPressureUnit":
					reloadSupplyFanStaticPressureUnit(args.Data);
					break;
				case "ReloadData":
					reloadData(args.Data);
					break;
			}
		}

		private void updateAndShowDialog(Dictionary<string, object> data)
		{
			// All fourteen keys must be present with the exact runtime type. A number boxed as int
			// or float fails "is double": for example, AirFlowRateData = 5 (an int) fails the
			// check. A single failing key returns silently, so no field changes and the form is
			// not shown.
			if (!(data.ContainsKey("AHUName") && data["AHUName"] is string) || !(data.ContainsKey("AirFlowRateData") && data["AirFlowRateData"] is double) || !(data.ContainsKey("SupplyTemperatureData") && data["SupplyTemperatureData"] is double) || !(data.ContainsKey("ReturnTemperatureData") && data["ReturnTemperatureData"] is double) || !(data.ContainsKey("CoolingCapacityData") && data["CoolingCapacityData"] is double) || !(data.ContainsKey("SupplyFanStaticPressureData") && data["SupplyFanStaticPressureData"] is double) || !(data.ContainsKey("SupplyFanEfficiencyData") && data["SupplyFanEfficiencyData"] is double) || !(data.ContainsKey("MinimumFanFractionData") && data["MinimumFanFractionData"] is double) || !(data.ContainsKey("AirFlowSpecMethod") && data["AirFlowSpecMethod"] is string) || !(data.ContainsKey("AirFlowRateUnit") && data["AirFlowRateUnit"] is string) || !(data.ContainsKey("SupplyTempUnit") && data["SupplyTempUnit"] is string) || !(data.ContainsKey("ReturnTempUnit") && data["ReturnTempUnit"] is string) || !(data.ContainsKey("CoolingCapacityUnit") && data["CoolingCapacityUnit"] is string) || !(data.ContainsKey("StaticPressureUnit") && data["StaticPressureUnit"] is string))
			{
				return;
			}
			string ahuName = data["AHUName"] as string;
			double airFlowRate = (double)data["AirFlowRateData"];
			double supplyTemperature = (double)data["SupplyTemperatureData"];
			double returnTemperature = (double)data["ReturnTemperatureData"];
			double coolingCapacity = (double)data["CoolingCapacityData"];
			double staticPressure = (double)data["SupplyFanStaticPressureData"];
			double fanEfficiency = (double)data["SupplyFanEfficiencyData"];
			double minFanFraction = (double)data["MinimumFanFractionData"];
			string method = data["AirFlowSpecMethod"] as string;
			string flowRateUnit = data["AirFlowRateUnit"] as string;
			string supplyTempUnit = data["SupplyTempUnit"] as string;
			string returnTempUnit = data["ReturnTempUnit"] as string;
			string coolingCapacityUnit = data["CoolingCapacityUnit"] as string;
			string staticPressureUnit = data["StaticPressureUnit"] as string;
			// ahuName cannot be null here, because the guard's "is string" test rejects null.
			textBoxCracName.Text = ahuName.ToString();
			// double.ToString uses the current culture: 1.5 shows as "1,5" where the comma is the
			// decimal mark. buttonApply_Click parses with the same culture, so an unedited value
			// reads back unchanged.
			textBoxAirFlowRate.Text = airFlowRate.ToString();
			textBoxSupplyAirAVgTemperature.Text = supplyTemperature.ToString();
			textBoxReturnAirAvgTemperature.Text = returnTemperature.ToString();
			textBoxCoolingCapacity.Text = coolingCapacity.ToString();
			textBoxSupplyFanEfficiency.Text = fanEfficiency.ToString();
			textBoxSupplyFanStaticPressure.Text = staticPressure.ToString();
			textBoxMinimumFanFraction.Text = minFanFraction.ToString();
			// These run after the text boxes are filled. Each setter that moves a combo to a new
			// index raises its SelectedIndexChanged handler, which fires the matching "Update…"
			// command before Show is reached.
			setAirFlowMethod(method);
			setFlowRateUnit(flowRateUnit);
			setSupplyTempUnit(supplyTempUnit);
			setReturnTempUnit(returnTempUnit);
			setCoolingCapacityUnit(coolingCapacityUnit);
			setStaticPressureUnit(staticPressureUnit);
			// OK is set before the form opens. Only Apply (OK again) or Cancel changes it later.
			DialogResult = DialogResult.OK;
			// Show is modeless and returns at once; the result arrives later through the Apply or
			// Cancel handlers.
			Show();
		}

		/// <summary>
		/// Maps the method name to a fixed item position. The match is exact and case-sensitive,
		/// and any other string, null included, selects index 0. For example, "Fan Curve Data"
		/// selects 1.
		/// </summary>
		private void setAirFlowMethod(string method)
		{
			switch (method)
			{
				case "Constant":
					comboBoxAirFlowSpecificationMethod.SelectedIndex = 0;
					break;
				case "Fan Curve Data":
					comboBoxAirFlowSpecificationMethod.SelectedIndex = 1;
					break;
				case "Variable Frequency Drive":
					comboBoxAirFlowSpecificationMethod.SelectedIndex = 2;
					break;
				default:
					comboBoxAirFlowSpecificationMethod.SelectedIndex = 0;
					break;
			}
		}

		/// <summary>
		/// Positions follow the item order K, R, F, C set in InitializeComponent. "F" selects 2,
		/// while "c" (lowercase) or null falls to the default, index 0.
		/// </summary>
		private void setSupplyTempUnit(string unit)
		{
			switch (unit)
			{
				case "K":
					comboBoxSupplyAirAvgTemperatureUnit.SelectedIndex = 0;
					break;
				case "R":
					comboBoxSupplyAirAvgTemperatureUnit.SelectedIndex = 1;
					break;
				case "F":
					comboBoxSupplyAirAvgTemperatureUnit.SelectedIndex = 2;
					break;
				case "C":
					comboBoxSupplyAirAvgTemperatureUnit.SelectedIndex = 3;
					break;
				default:
					comboBoxSupplyAirAvgTemperatureUnit.SelectedIndex = 0;
					break;
			}
		}

		private void setReturnTempUnit(string unit)
		{
			switch (unit)
			{
				case "K":
					comboBoxReturnAirAvgTemperatureUnit.SelectedIndex = 0;
					break;
				case "R":
					comboBoxReturnAirAvgTemperatureUnit.SelectedIndex = 1;
					break;
				case "F":
					comboBoxReturnAirAvgTemperatureUnit.SelectedIndex = 2;
					break;
				case "C":
					comboBoxReturnAirAvgTemperatureUnit.SelectedIndex = 3;
					break;
				default:
					comboBoxReturnAirAvgTemperatureUnit.SelectedIndex = 0;
					break;
			}
		}

		/// <summary>
		/// Selection is by position, so the result depends on the incoming string matching a case
		/// label, not on the item's displayed text. Unknown strings select index 0, the first item.
		/// </summary>
		private void setStaticPressureUnit(string unit)
		{
			switch (unit)
			{
				case "Pa":
					comboBoxSupplyFanStaticPressureUnit.SelectedIndex = 0;
					break;
				case "mmHg":
					comboBoxSupplyFanStaticPressureUnit.SelectedIndex = 1;
					break;
				case "in H2O":
					comboBoxSupplyFanStaticPressureUnit.SelectedIndex = 2;
					break;
				case "lbf/in2":
					comboBoxSupplyFanStaticPressureUnit.SelectedIndex = 3;
					break;
				case "lbf/ft2":
					comboBoxSupplyFanStaticPressureUnit.SelectedIndex = 4;
					break;
				default:
					comboBoxSupplyFanStaticPressureUnit.SelectedIndex = 0;
					break;
			}
		}

		/// <summary>
		/// Only two units exist: "cfm" selects 1, and everything else selects index 0.
		/// </summary>
		private void setFlowRateUnit(string unit)
		{
			switch (unit)
			{
				case "m3/s":
					comboBoxAirFlowRateUnit.SelectedIndex = 0;
					break;
				case "cfm":
					comboBoxAirFlowRateUnit.SelectedIndex = 1;
					break;
				default:
					comboBoxAirFlowRateUnit.SelectedIndex = 0;
					break;
			}
		}

		/// <summary>
		/// Seven positions matching the seven items added in InitializeComponent. For example,
		/// "ton" selects 5 and an unknown unit selects 0 ("W").
		/// </summary>
		private void setCoolingCapacityUnit(string unit)
		{
			switch (unit)
			{
				case "W":
					comboBoxCoolingCapacityUnit.SelectedIndex = 0;
					break;
				case "erg/s":
					comboBoxCoolingCapacityUnit.SelectedIndex = 1;
					break;
				case "ft-lbf/s":
					comboBoxCoolingCapacityUnit.SelectedIndex = 2;
					break;
				case "Btu/h":
					comboBoxCoolingCapacityUnit.SelectedIndex = 3;
					break;
				case "hp":
					comboBoxCoolingCapacityUnit.SelectedIndex = 4;
					break;
				case "ton":
					comboBoxCoolingCapacityUnit.SelectedIndex = 5;
					break;
				case "kW":
					comboBoxCoolingCapacityUnit.SelectedIndex = 6;
					break;
				default:
					comboBoxCoolingCapacityUnit.SelectedIndex = 0;
					break;
			}
		}

		/// <summary>
		/// Shows a modal exclamation box with only an OK button and changes none of the form's
		/// controls.
		/// </summary>
		private void invalid()
		{
			DaylightMessageBox.Show("Some values aren't valid.\nCheck the entries, then try again.", "CoolSim", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
		}

		/// <summary>
		/// A present key whose value is not a string gives null through "as", and assigning null
		/// makes the text box empty. An absent key leaves the name as it was.
		/// </summary>
		private void refresh(Dictionary<string, object> data)
		{
			if (data.ContainsKey("CracName"))
			{
				textBoxCracName.Text = (data["CracName"] as string);
			}
		}

		/// <summary>
		/// The value is applied by setting Text rather than an index, unlike setAirFlowMethod. A
		/// missing key or a non-string value leaves the combo untouched.
		/// </summary>
		private void reloadAirFlowSpecMethod(Dictionary<string, object> data)
		{
			if (data.ContainsKey("AirFlowSpecMethod") && data["AirFlowSpecMethod"] is string)
			{
				string method = Convert.ToString(data["AirFlowSpecMethod"]);
				comboBoxAirFlowSpecificationMethod.Text = method;
			}
		}

		private void reloadAirFlowRateUnit(Dictionary<string, object> data)
		{
			if (data.ContainsKey("AirFlowRateUnit") && data["AirFlowRateUnit"] is string)
			{
				string unit = Convert.ToString(data["AirFlowRateUnit"]);
				comboBoxAirFlowRateUnit.Text = unit;
			}
		}

		private void reloadSupplyAirAvgTemperatureUnit(Dictionary<string, object> data)
		{
			if (data.ContainsKey("SupplyAirAvgTemperatureUnit") && data["SupplyAirAvgTemperatureUnit"] is string)
			{
				string unit = Convert.ToString(data["SupplyAirAvgTemperatureUnit"]);
				comboBoxSupplyAirAvgTemperatureUnit.Text = unit;
			}
		}

		private void reloadReturnAirAvgTemperatureUnit(Dictionary<string, object> data)
		{
			if (data.ContainsKey("ReturnAirAvgTemperatureUnit") && data["ReturnAirAvgTemperatureUnit"] is string)
			{
				string unit = Convert.ToString(data["ReturnAirAvgTemperatureUnit"]);
				comboBoxReturnAirAvgTemperatureUnit.Text = unit;
			}
		}

		private void reloadCoolingCapacityUnit(Dictionary<string, object> data)
		{
			if (data.ContainsKey("CoolingCapacityUnit") && data["CoolingCapacityUnit"] is string)
			{
				string unit = Convert.ToString(data["CoolingCapacityUnit"]);
				comboBoxCoolingCapacityUnit.Text = unit;
			}
		}

		private void reloadSupplyFanStaticPressureUnit(Dictionary<string, object> data)
		{
			if (data.ContainsKey("SupplyFanStaticPressureUnit") && data["SupplyFanStaticPressureUnit"] is string)
			{
				string unit = Convert.ToString(data["SupplyFanStaticPressureUnit"]);
				comboBoxSupplyFanStaticPressureUnit.Text = unit;
			}
		}

		/// <summary>
		/// All seven "Reloaded…" keys must hold doubles, or nothing changes. The name and all combo
		/// selections are never touched here, only the numeric text boxes.
		/// </summary>
		private void reloadData(Dictionary<string, object> data)
		{
			if (data.ContainsKey("ReloadedAirFlowRateData") && data["ReloadedAirFlowRateData"] is double && data.ContainsKey("ReloadedSupplyAirAvgTempData") && data["ReloadedSupplyAirAvgTempData"] is double && data.ContainsKey("ReloadedReturnAirAvgTempData") && data["ReloadedReturnAirAvgTempData"] is double && data.ContainsKey("ReloadedCoolingCapacityData") && data["ReloadedCoolingCapacityData"] is double && data.ContainsKey("ReloadedSupplyFanEfficiencyData") && data["ReloadedSupplyFanEfficiencyData"] is double && data.ContainsKey("ReloadedSupplyFanStaticPressureData") && data["ReloadedSupplyFanStaticPressureData"] is double && data.ContainsKey("ReloadedMinFanFractionData") && data["ReloadedMinFanFractionData"] is double)
			{
				double airFlowRate = (double)data["ReloadedAirFlowRateData"];
				double supplyTemperature = (double)data["ReloadedSupplyAirAvgTempData"];
				double returnTemperature = (double)data["ReloadedReturnAirAvgTempData"];
				double coolingCapacity = (double)data["ReloadedCoolingCapacityData"];
				double fanEfficiency = (double)data["ReloadedSupplyFanEfficiencyData"];
				double staticPressure = (double)data["ReloadedSupplyFanStaticPressureData"];
				double minFanFraction = (double)data["ReloadedMinFanFractionData"];
				textBoxAirFlowRate.Text = airFlowRate.ToString();
				textBoxSupplyAirAVgTemperature.Text = supplyTemperature.ToString();
				textBoxReturnAirAvgTemperature.Text = returnTemperature.ToString();
				textBoxCoolingCapacity.Text = coolingCapacity.ToString();
				textBoxSupplyFanEfficiency.Text = fanEfficiency.ToString();
				textBoxSupplyFanStaticPressure.Text = staticPressure.ToString();
				textBoxMinimumFanFraction.Text = minFanFraction.ToString();
			}
		}

		/// <summary>
		/// The box is overwritten with paraAllignedName's result before sending, so the text the
		/// user sees is the same string sent under "CracName".
		/// </summary>
		private void buttonRename_Click(object sender, EventArgs e)
		{
			Dictionary<string, object> dictionary = new Dictionary<string, object>();
			// Reassigning Text here does not raise any handler in this class, because no
			// TextChanged handler is wired.
			textBoxCracName.Text = paraAllignedName(textBoxCracName.Text);
			dictionary.Add("CracName", textBoxCracName.Text);
			CommandEventArgs args = CreateCommandEventArgs("UpdateName", dictionary);
			FireViewPropertyChanged(this, args);
		}

		/// <summary>
		/// Sends the combo's display text, not its index. Since InitializeComponent disables this
		/// combo, a change normally comes from code such as setAirFlowMethod or
		/// reloadAirFlowSpecMethod.
		/// </summary>
		private void comboBoxAirFlowSpecificationMethod_SelectedIndexChanged(object sender, EventArgs e)
		{
			Dictionary<string, object> dictionary = new Dictionary<string, object>();
			dictionary = new Dictionary<string, object>
			{
				{
					"AirFlowSpecMethod",
					comboBoxAirFlowSpecificationMethod.Text
				}
			};
			CommandEventArgs args = CreateCommandEventArgs("UpdateAirFlowSpecMethod", dictionary);
			FireViewPropertyChanged(this, args);
		}

		/// <summary>
		/// Sends the visible item text, for example "cfm" after setFlowRateUnit("cfm") moves the
		/// index to 1.
		/// </summary>
		private void comboBoxAirFlowRateUnit_SelectedIndexChanged(object sender, EventArgs e)
		{
			Dictionary<string, object> dictionary = new Dictionary<string, object>();
			dictionary = new Dictionary<string, object>
			{
				{
					"AirFlowRateUnit",
					comboBoxAirFlowRateUnit.Text
				}
			};
			CommandEventArgs args = CreateCommandEventArgs("UpdateAirFlowRateUnit", dictionary);
			FireViewPropertyChanged(this, args);
		}

		private void comboBoxSupplyAirAvgTemperatureUnit_SelectedIndexChanged(object sender, EventArgs e)
		{
			Dictionary<string, object> dictionary = new Dictionary<string, object>();
			dictionary = new Dictionary<string, object>
			{
				{
					"SupplyAirAvgTemperatureUnit",
					comboBoxSupplyAirAvgTemperatureUnit.Text
				}
			};
			CommandEventArgs args = CreateCommandEventArgs("UpdateSupplyAirAvgTemperatureUnit", dictionary);
			FireViewPropertyChanged(this, args);
		}

		private void comboBoxReturnAirAvgTemperatureUnit_SelectedIndexChanged(object sender, EventArgs e)
		{
			Dictionary<string, object> dictionary = new Dictionary<string, object>();
			dictionary = new Dictionary<string, object>
			{
				{
					"ReturnAirAvgTemperatureUnit",
					comboBoxReturnAirAvgTemperatureUnit.Text
				}
			};
			CommandEventArgs args = CreateCommandEventArgs("UpdateReturnAirAvgTemperatureUnit", dictionary);
			FireViewPropertyChanged(this, args);
		}

		private void comboBoxCoolingCapacityUnit_SelectedIndexChanged(object sender, EventArgs e)
		{
			Dictionary<string, object> dictionary = new Dictionary<string, object>();
			dictionary = new Dictionary<string, object>
			{
				{
					"CoolingCapacityUnit",
					comboBoxCoolingCapacityUnit.Text
				}
			};
			CommandEventArgs args = CreateCommandEventArgs("UpdateCoolingCapacityUnit", dictionary);
			FireViewPropertyChanged(this, args);
		}

		/// <summary>
		/// The value sent is the item text, so index 2 sends "In H2O" even when the incoming unit
		/// string was "in H2O".
		/// </summary>
		private void comboBoxSupplyFanStaticPressureUnit_SelectedIndexChanged(object sender, EventArgs e)
		{
			Dictionary<string, object> dictionary = new Dictionary<string, object>();
			dictionary = new Dictionary<string, object>
			{
				{
					"SupplyFanStaticPressureUnit",
					comboBoxSupplyFanStaticPressureUnit.Text
				}
			};
			CommandEventArgs args = CreateCommandEventArgs("UpdateSupplyFanStaticPressureUnit", dictionary);
			FireViewPropertyChanged(this, args);
		}

		/// <summary>
		/// Parses all seven boxes in order with the current culture. Any failure jumps to the empty
		/// catch: an empty box, text such as "abc", or a value too large for a double. The form
		/// then stays open with no message and no command sent.
		/// </summary>
		private void buttonApply_Click(object sender, EventArgs e)
		{
			try
			{
				double airFlowRate = Convert.ToDouble(textBoxAirFlowRate.Text);
				double supplyTemperature = Convert.ToDouble(textBoxSupplyAirAVgTemperature.Text);
				double returnTemperature = Convert.ToDouble(textBoxReturnAirAvgTemperature.Text);
				double coolingCapacity = Convert.ToDouble(textBoxCoolingCapacity.Text);
				double fanEfficiency = Convert.ToDouble(textBoxSupplyFanEfficiency.Text);
				double staticPressure = Convert.ToDouble(textBoxSupplyFanStaticPressure.Text);
				double minFanFraction = Convert.ToDouble(textBoxMinimumFanFraction.Text);
				Dictionary<string, object> dictionary = new Dictionary<string, object>();
				// These keys differ from the incoming ones: "SupplyAirAvgTempData" here versus
				// "SupplyTemperatureData" in updateAndShowDialog. The receiver must expect these
				// names.
				dictionary = new Dictionary<string, object>
				{
					{
						"AirFlowRateData",
						airFlowRate
					},
					{
						"SupplyAirAvgTempData",
						supplyTemperature
					},
					{
						"ReturnAirAvgTempData",
						returnTemperature
					},
					{
						"CoolingCapacityData",
						coolingCapacity
					},
					{
						"SupplyFanEfficiencyData",
						fanEfficiency
					},
					{
						"SupplyFanStaticPressureData",
						staticPressure
					},
					{
						"MinFanFractionData",
						minFanFraction
					}
				};
				CommandEventArgs args = CreateCommandEventArgs("UpdateData", dictionary);
				// The command is fired before DialogResult and Close. An exception thrown by a
				// listener lands in the same empty catch, leaving the form open.
				FireViewPropertyChanged(this, args);
				DialogResult = DialogResult.OK;
				Close();
			}
			catch
			{
			}
		}

		/// <summary>
		/// Sends no command, so any edits in the text boxes are dropped. Only the result and the
		/// closing reach the caller.
		/// </summary>
		private void buttonCancel_Click(object sender, EventArgs e)
		{
			DialogResult = DialogResult.Cancel;
			Close();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Lays the form out as a one-column table with three rows: a percentage-sized row for the
		/// name group, a percentage-sized row for the Thermal tab, and a fixed 34-pixel row for
		/// Apply and Cancel. Every combo box is created disabled. So are the flow rate,
		/// temperature, cooling capacity and static pressure boxes, leaving supply fan efficiency
		/// and minimum fan fraction as the only editable numeric boxes. ControlBox is false, so
		/// Apply and Cancel are the form's own ways to close it. "CRAC On" starts checked.
		/// </summary>
		private void InitializeComponent()
		{
			tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
			groupBox1 = new System.Windows.Forms.GroupBox();
			buttonRename = new System.Windows.Forms.Button();
			textBoxCracName = new System.Windows.Forms.TextBox();
			labelCracName = new System.Windows.Forms.Label();
			flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
			buttonApply = new System.Windows.Forms.Button();
			buttonCancel = new System.Windows.Forms.Button();
			tabControlThermal = new System.Windows.Forms.TabControl();
			tabPageThermal = new System.Windows.Forms.TabPage();
			labelWarning = new System.Windows.Forms.Label();
			groupBoxCracStatus = new System.Windows.Forms.GroupBox();
			radioButtonFanOnly = new System.Windows.Forms.RadioButton();
			radioButtonCracOff = new System.Windows.Forms.RadioButton();
			radioButtonCracOn = new System.Windows.Forms.RadioButton();
			groupBoxFanData = new System.Windows.Forms.GroupBox();
			labelPercentage = new System.Windows.Forms.Label();
			textBoxMinimumFanFraction = new System.Windows.Forms.TextBox();
			labelMinimumFanFraction = new System.Windows.Forms.Label();
			comboBoxSupplyFanStaticPressureUnit = new System.Windows.Forms.ComboBox();
			textBoxSupplyFanStaticPressure = new System.Windows.Forms.TextBox();
			labelSupplyFanStaticPressure = new System.Windows.Forms.Label();
			textBoxSupplyFanEfficiency = new System.Windows.Forms.TextBox();
			labelSupplyFanEfficiency = new System.Windows.Forms.Label();
			comboBoxCoolingCapacityUnit = new System.Windows.Forms.ComboBox();
			textBoxCoolingCapacity = new System.Windows.Forms.TextBox();
			labelCoolingCapacity = new System.Windows.Forms.Label();
			comboBoxReturnAirAvgTemperatureUnit = new System.Windows.Forms.ComboBox();
			textBoxReturnAirAvgTemperature = new System.Windows.Forms.TextBox();
			labelReturnAirAvgTemperature = new System.Windows.Forms.Label();
			comboBoxSupplyAirAvgTemperatureUnit = new System.Windows.Forms.ComboBox();
			textBoxSupplyAirAVgTemperature = new System.Windows.Forms.TextBox();
			labelSupplyAirAvgTemperature = new System.Windows.Forms.Label();
			comboBoxAirFlowRateUnit = new System.Windows.Forms.ComboBox();
			textBoxAirFlowRate = new System.Windows.Forms.TextBox();
			labelAirFlowRate = new System.Windows.Forms.Label();
			comboBoxAirFlowSpecificationMethod = new System.Windows.Forms.ComboBox();
			labelAirFlowSpecMethod = new System.Windows.Forms.Label();
			tableLayoutPanel1.SuspendLayout();
			groupBox1.SuspendLayout();
			flowLayoutPanel1.SuspendLayout();
			tabControlThermal.SuspendLayout();
			tabPageThermal.SuspendLayout();
			groupBoxCracStatus.SuspendLayout();
			groupBoxFanData.SuspendLayout();
			SuspendLayout();
			tableLayoutPanel1.ColumnCount = 1;
			tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100f));
			tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20f));
			tableLayoutPanel1.Controls.Add(groupBox1, 0, 0);
			tableLayoutPanel1.Controls.Add(flowLayoutPanel1, 0, 2);
			tableLayoutPanel1.Controls.Add(tabControlThermal, 0, 1);
			tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
			tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
			tableLayoutPanel1.Name = "tableLayoutPanel1";
			tableLayoutPanel1.RowCount = 3;
			tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 13.65854f));
			tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 86.34146f));
			tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34f));
			tableLayoutPanel1.Size = new System.Drawing.Size(367, 486);
			tableLayoutPanel1.TabIndex = 0;
			groupBox1.Controls.Add(buttonRename);
			groupBox1.Controls.Add(textBoxCracName);
			groupBox1.Controls.Add(labelCracName);
			groupBox1.Dock = System.Windows.Forms.DockStyle.Fill;
			groupBox1.Location = new System.Drawing.Point(3, 3);
			groupBox1.Name = "groupBox1";
			groupBox1.Size = new System.Drawing.Size(361, 55);
			groupBox1.TabIndex = 0;
			groupBox1.TabStop = false;
			buttonRename.Location = new System.Drawing.Point(280, 15);
			buttonRename.Name = "buttonRename";
			buttonRename.Size = new System.Drawing.Size(75, 23);
			buttonRename.TabIndex = 2;
			buttonRename.Text = "Rename";
			buttonRename.UseVisualStyleBackColor = true;
			buttonRename.Click += new System.EventHandler(buttonRename_Click);
			textBoxCracName.Location = new System.Drawing.Point(96, 17);
			textBoxCracName.Name = "textBoxCracName";
			textBoxCracName.Size = new System.Drawing.Size(165, 20);
			textBoxCracName.TabIndex = 1;
			labelCracName.AutoSize = true;
			labelCracName.Location = new System.Drawing.Point(10, 20);
			labelCracName.Name = "labelCracName";
			labelCracName.Size = new System.Drawing.Size(70, 13);
			labelCracName.TabIndex = 0;
			labelCracName.Text = "CRAC Name:";
			flowLayoutPanel1.Controls.Add(buttonApply);
			flowLayoutPanel1.Controls.Add(buttonCancel);
			flowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Right;
			flowLayoutPanel1.Location = new System.Drawing.Point(202, 454);
			flowLayoutPanel1.Name = "flowLayoutPanel1";
			flowLayoutPanel1.Size = new System.Drawing.Size(162, 29);
			flowLayoutPanel1.TabIndex = 1;
			buttonApply.Location = new System.Drawing.Point(3, 3);
			buttonApply.Name = "buttonApply";
			buttonApply.Size = new System.Drawing.Size(75, 23);
			buttonApply.TabIndex = 0;
			buttonApply.Text = "Apply";
			buttonApply.UseVisualStyleBackColor = true;
			buttonApply.Click += new System.EventHandler(buttonApply_Click);
			buttonCancel.Location = new System.Drawing.Point(84, 3);
			buttonCancel.Name = "buttonCancel";
			buttonCancel.Size = new System.Drawing.Size(75, 23);
			buttonCancel.TabIndex = 1;
			buttonCancel.Text = "Cancel";
			buttonCancel.UseVisualStyleBackColor = true;
			buttonCancel.Click += new System.EventHandler(buttonCancel_Click);
			tabControlThermal.Controls.Add(tabPageThermal);
			tabControlThermal.Dock = System.Windows.Forms.DockStyle.Fill;
			tabControlThermal.Location = new System.Drawing.Point(3, 64);
			tabControlThermal.Name = "tabControlThermal";
			tabControlThermal.SelectedIndex = 0;
			tabControlThermal.Size = new System.Drawing.Size(361, 384);
			tabControlThermal.TabIndex = 2;
			tabPageThermal.Controls.Add(labelWarning);
			tabPageThermal.Controls.Add(groupBoxCracStatus);
			tabPageThermal.Controls.Add(groupBoxFanData);
			tabPageThermal.Controls.Add(comboBoxCoolingCapacityUnit);
			tabPageThermal.Controls.Add(textBoxCoolingCapacity);
			tabPageThermal.Controls.Add(labelCoolingCapacity);
			tabPageThermal.Controls.Add(comboBoxReturnAirAvgTemperatureUnit);
			tabPageThermal.Controls.Add(textBoxReturnAirAvgTemperature);
			tabPageThermal.Controls.Add(labelReturnAirAvgTemperature);
			tabPageThermal.Controls.Add(comboBoxSupplyAirAvgTemperatureUnit);
			tabPageThermal.Controls.Add(textBoxSupplyAirAVgTemperature);
			tabPageThermal.Controls.Add(labelSupplyAirAvgTemperature);
			tabPageThermal.Controls.Add(comboBoxAirFlowRateUnit);
			tabPageThermal.Controls.Add(textBoxAirFlowRate);
			tabPageThermal.Controls.Add(labelAirFlowRate);
			tabPageThermal.Controls.Add(comboBoxAirFlowSpecificationMethod);
			tabPageThermal.Controls.Add(labelAirFlowSpecMethod);
			tabPageThermal.Location = new System.Drawing.Point(4, 22);
			tabPageThermal.Name = "tabPageThermal";
			tabPageThermal.Padding = new System.Windows.Forms.Padding(3);
			tabPageThermal.Size = new System.Drawing.Size(353, 358);
			tabPageThermal.TabIndex = 0;
			tabPageThermal.Text = "Thermal";
			tabPageThermal.UseVisualStyleBackColor = true;
			labelWarning.AutoSize = true;
			labelWarning.Location = new System.Drawing.Point(7, 329);
			labelWarning.Name = "labelWarning";
			labelWarning.Size = new System.Drawing.Size(163, 13);
			labelWarning.TabIndex = 16;
			labelWarning.Text = "* Values are calculated from CFD";
			groupBoxCracStatus.Controls.Add(radioButtonFanOnly);
			groupBoxCracStatus.Controls.Add(radioButtonCracOff);
			groupBoxCracStatus.Controls.Add(radioButtonCracOn);
			groupBoxCracStatus.Location = new System.Drawing.Point(7, 268);
			groupBoxCracStatus.Name = "groupBoxCracStatus";
			groupBoxCracStatus.Size = new System.Drawing.Size(338, 51);
			groupBoxCracStatus.TabIndex = 15;
			groupBoxCracStatus.TabStop = false;
			groupBoxCracStatus.Text = "CRAC Status";
			radioButtonFanOnly.AutoSize = true;
			radioButtonFanOnly.Location = new System.Drawing.Point(256, 20);
			radioButtonFanOnly.Name = "radioButtonFanOnly";
			radioButtonFanOnly.Size = new System.Drawing.Size(67, 17);
			radioButtonFanOnly.TabIndex = 2;
			radioButtonFanOnly.Text = "Fan Only";
			radioButtonFanOnly.UseVisualStyleBackColor = true;
			radioButtonCracOff.AutoSize = true;
			radioButtonCracOff.Location = new System.Drawing.Point(123, 20);
			radioButtonCracOff.Name = "radioButtonCracOff";
			radioButtonCracOff.Size = new System.Drawing.Size(71, 17);
			radioButtonCracOff.TabIndex = 1;
			radioButtonCracOff.Text = "CRAC Off";
			radioButtonCracOff.UseVisualStyleBackColor = true;
			radioButtonCracOn.AutoSize = true;
			radioButtonCracOn.Checked = true;
			radioButtonCracOn.Location = new System.Drawing.Point(10, 20);
			radioButtonCracOn.Name = "radioButtonCracOn";
			radioButtonCracOn.Size = new System.Drawing.Size(71, 17);
			radioButtonCracOn.TabIndex = 0;
			radioButtonCracOn.TabStop = true;
			radioButtonCracOn.Text = "CRAC On";
			radioButtonCracOn.UseVisualStyleBackColor = true;
			groupBoxFanData.Controls.Add(labelPercentage);
			groupBoxFanData.Controls.Add(textBoxMinimumFanFraction);
			groupBoxFanData.Controls.Add(labelMinimumFanFraction);
			groupBoxFanData.Controls.Add(comboBoxSupplyFanStaticPressureUnit);
			groupBoxFanData.Controls.Add(textBoxSupplyFanStaticPressure);
			groupBoxFanData.Controls.Add(labelSupplyFanStaticPressure);
			groupBoxFanData.Controls.Add(textBoxSupplyFanEfficiency);
			groupBoxFanData.Controls.Add(labelSupplyFanEfficiency);
			groupBoxFanData.Location = new System.Drawing.Point(7, 168);
			groupBoxFanData.Name = "groupBoxFanData";
			groupBoxFanData.Size = new System.Drawing.Size(338, 99);
			groupBoxFanData.TabIndex = 14;
			groupBoxFanData.TabStop = false;
			groupBoxFanData.Text = "Fan Data";
			labelPercentage.AutoSize = true;
			labelPercentage.Location = new System.Drawing.Point(274, 18);
			labelPercentage.Name = "labelPercentage";
			labelPercentage.Size = new System.Drawing.Size(15, 13);
			labelPercentage.TabIndex = 8;
			labelPercentage.Text = "%";
			textBoxMinimumFanFraction.Location = new System.Drawing.Point(158, 71);
			textBoxMinimumFanFraction.Name = "textBoxMinimumFanFraction";
			textBoxMinimumFanFraction.Size = new System.Drawing.Size(110, 20);
			textBoxMinimumFanFraction.TabIndex = 7;
			labelMinimumFanFraction.AutoSize = true;
			labelMinimumFanFraction.Location = new System.Drawing.Point(7, 74);
			labelMinimumFanFraction.Name = "labelMinimumFanFraction";
			labelMinimumFanFraction.Size = new System.Drawing.Size(113, 13);
			labelMinimumFanFraction.TabIndex = 6;
			labelMinimumFanFraction.Text = "Minimum Fan Fraction:";
			comboBoxSupplyFanStaticPressureUnit.Enabled = false;
			comboBoxSupplyFanStaticPressureUnit.FormattingEnabled = true;
			comboBoxSupplyFanStaticPressureUnit.Items.AddRange(new object[5] { "Pa", "mmHg", "In H2O", "lbf/in2", "lbf/ft2" });
			comboBoxSupplyFanStaticPressureUnit.Location = new System.Drawing.Point(274, 44);
			comboBoxSupplyFanStaticPressureUnit.Name = "comboBoxSupplyFanStaticPressureUnit";
			comboBoxSupplyFanStaticPressureUnit.Size = new System.Drawing.Size(53, 21);
			comboBoxSupplyFanStaticPressureUnit.TabIndex = 5;
			comboBoxSupplyFanStaticPressureUnit.SelectedIndexChanged += new System.EventHandler(comboBoxSupplyFanStaticPressureUnit_SelectedIndexChanged);
			textBoxSupplyFanStaticPressure.Enabled = false;
			textBoxSupplyFanStaticPressure.Location = new System.Drawing.Point(158, 44);
			textBoxSupplyFanStaticPressure.Name = "textBoxSupplyFanStaticPressure";
			textBoxSupplyFanStaticPressure.Size = new System.Drawing.Size(110, 20);
			textBoxSupplyFanStaticPressure.TabIndex = 4;
			labelSupplyFanStaticPressure.AutoSize = true;
			labelSupplyFanStaticPressure.Location = new System.Drawing.Point(7, 47);
			labelSupplyFanStaticPressure.Name = "labelSupplyFanStaticPressure";
			labelSupplyFanStaticPressure.Size = new System.Drawing.Size(137, 13);
			labelSupplyFanStaticPressure.TabIndex = 3;
			labelSupplyFanStaticPressure.Text = "Supply Fan Static Pressure:";
			textBoxSupplyFanEfficiency.Location = new System.Drawing.Point(158, 15);
			textBoxSupplyFanEfficiency.Name = "textBoxSupplyFanEfficiency";
			textBoxSupplyFanEfficiency.Size = new System.Drawing.Size(110, 20);
			textBoxSupplyFanEfficiency.TabIndex = 1;
			labelSupplyFanEfficiency.AutoSize = true;
			labelSupplyFanEfficiency.Location = new System.Drawing.Point(7, 18);
			labelSupplyFanEfficiency.Name = "labelSupplyFanEfficiency";
			labelSupplyFanEfficiency.Size = new System.Drawing.Size(112, 13);
			labelSupplyFanEfficiency.TabIndex = 0;
			labelSupplyFanEfficiency.Text = "Supply Fan Efficiency:";
			comboBoxCoolingCapacityUnit.Enabled = false;
			comboBoxCoolingCapacityUnit.FormattingEnabled = true;
			comboBoxCoolingCapacityUnit.Items.AddRange(new object[7] { "W", "erg/s", "ft-lbf/s", "Btu/h", "hp", "ton", "kW" });
			comboBoxCoolingCapacityUnit.Location = new System.Drawing.Point(284, 142);
			comboBoxCoolingCapacityUnit.Name = "comboBoxCoolingCapacityUnit";
			comboBoxCoolingCapacityUnit.Size = new System.Drawing.Size(59, 21);
			comboBoxCoolingCapacityUnit.TabIndex = 13;
			comboBoxCoolingCapacityUnit.SelectedIndexChanged += new System.EventHandler(comboBoxCoolingCapacityUnit_SelectedIndexChanged);
			textBoxCoolingCapacity.Enabled = false;
			textBoxCoolingCapacity.Location = new System.Drawing.Point(168, 142);
			textBoxCoolingCapacity.Name = "textBoxCoolingCapacity";
			textBoxCoolingCapacity.Size = new System.Drawing.Size(110, 20);
			textBoxCoolingCapacity.TabIndex = 12;
			labelCoolingCapacity.AutoSize = true;
			labelCoolingCapacity.Location = new System.Drawing.Point(7, 145);
			labelCoolingCapacity.Name = "labelCoolingCapacity";
			labelCoolingCapacity.Size = new System.Drawing.Size(89, 13);
			labelCoolingCapacity.TabIndex = 11;
			labelCoolingCapacity.Text = "Cooling Capacity:";
			comboBoxReturnAirAvgTemperatureUnit.Enabled = false;
			comboBoxReturnAirAvgTemperatureUnit.FormattingEnabled = true;
			comboBoxReturnAirAvgTemperatureUnit.Items.AddRange(new object[4] { "K", "R", "F", "C" });
			comboBoxReturnAirAvgTemperatureUnit.Location = new System.Drawing.Point(284, 112);
			comboBoxReturnAirAvgTemperatureUnit.Name = "comboBoxReturnAirAvgTemperatureUnit";
			comboBoxReturnAirAvgTemperatureUnit.Size = new System.Drawing.Size(59, 21);
			comboBoxReturnAirAvgTemperatureUnit.TabIndex = 10;
			comboBoxReturnAirAvgTemperatureUnit.SelectedIndexChanged += new System.EventHandler(comboBoxReturnAirAvgTemperatureUnit_SelectedIndexChanged);
			textBoxReturnAirAvgTemperature.Enabled = false;
			textBoxReturnAirAvgTemperature.Location = new System.Drawing.Point(168, 112);
			textBoxReturnAirAvgTemperature.Name = "textBoxReturnAirAvgTemperature";
			textBoxReturnAirAvgTemperature.Size = new System.Drawing.Size(110, 20);
			textBoxReturnAirAvgTemperature.TabIndex = 9;
			labelReturnAirAvgTemperature.AutoSize = true;
			labelReturnAirAvgTemperature.Location = new System.Drawing.Point(7, 115);
			labelReturnAirAvgTemperature.Name = "labelReturnAirAvgTemperature";
			labelReturnAirAvgTemperature.Size = new System.Drawing.Size(105, 13);
			labelReturnAirAvgTemperature.TabIndex = 8;
			labelReturnAirAvgTemperature.Text = "Return Temperature:";
			comboBoxSupplyAirAvgTemperatureUnit.Enabled = false;
			comboBoxSupplyAirAvgTemperatureUnit.FormattingEnabled = true;
			comboBoxSupplyAirAvgTemperatureUnit.Items.AddRange(new object[4] { "K", "R", "F", "C" });
			comboBoxSupplyAirAvgTemperatureUnit.Location = new System.Drawing.Point(284, 80);
			comboBoxSupplyAirAvgTemperatureUnit.Name = "comboBoxSupplyAirAvgTemperatureUnit";
			comboBoxSupplyAirAvgTemperatureUnit.Size = new System.Drawing.Size(59, 21);
			comboBoxSupplyAirAvgTemperatureUnit.TabIndex = 7;
			comboBoxSupplyAirAvgTemperatureUnit.SelectedIndexChanged += new System.EventHandler(comboBoxSupplyAirAvgTemperatureUnit_SelectedIndexChanged);
			textBoxSupplyAirAVgTemperature.Enabled = false;
			textBoxSupplyAirAVgTemperature.Location = new System.Drawing.Point(168, 80);
			textBoxSupplyAirAVgTemperature.Name = "textBoxSupplyAirAVgTemperature";
			textBoxSupplyAirAVgTemperature.Size = new System.Drawing.Size(110, 20);
			textBoxSupplyAirAVgTemperature.TabIndex = 6;
			labelSupplyAirAvgTemperature.AutoSize = true;
			labelSupplyAirAvgTemperature.Location = new System.Drawing.Point(7, 83);
			labelSupplyAirAvgTemperature.Name = "labelSupplyAirAvgTemperature";
			labelSupplyAirAvgTemperature.Size = new System.Drawing.Size(105, 13);
			labelSupplyAirAvgTemperature.TabIndex = 5;
			labelSupplyAirAvgTemperature.Text = "Supply Temperature:";
			comboBoxAirFlowRateUnit.Enabled = false;
			comboBoxAirFlowRateUnit.FormattingEnabled = true;
			comboBoxAirFlowRateUnit.Items.AddRange(new object[2] { "m3/s", "cfm" });
			comboBoxAirFlowRateUnit.Location = new System.Drawing.Point(284, 47);
			comboBoxAirFlowRateUnit.Name = "comboBoxAirFlowRateUnit";
			comboBoxAirFlowRateUnit.Size = new System.Drawing.Size(59, 21);
			comboBoxAirFlowRateUnit.TabIndex = 4;
			comboBoxAirFlowRateUnit.SelectedIndexChanged += new System.EventHandler(comboBoxAirFlowRateUnit_SelectedIndexChanged);
			textBoxAirFlowRate.Enabled = false;
			textBoxAirFlowRate.Location = new System.Drawing.Point(168, 48);
			textBoxAirFlowRate.Name = "textBoxAirFlowRate";
			textBoxAirFlowRate.Size = new System.Drawing.Size(110, 20);
			textBoxAirFlowRate.TabIndex = 3;
			labelAirFlowRate.AutoSize = true;
			labelAirFlowRate.Location = new System.Drawing.Point(7, 50);
			labelAirFlowRate.Name = "labelAirFlowRate";
			labelAirFlowRate.Size = new System.Drawing.Size(73, 13);
			labelAirFlowRate.TabIndex = 2;
			labelAirFlowRate.Text = "Air Flow Rate:";
			comboBoxAirFlowSpecificationMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			comboBoxAirFlowSpecificationMethod.Enabled = false;
			comboBoxAirFlowSpecificationMethod.FormattingEnabled = true;
			comboBoxAirFlowSpecificationMethod.Items.AddRange(new object[3] { "Constant", "Fan Curve Data", "Variable Frequency Drive" });
			comboBoxAirFlowSpecificationMethod.Location = new System.Drawing.Point(168, 15);
			comboBoxAirFlowSpecificationMethod.Name = "comboBoxAirFlowSpecificationMethod";
			comboBoxAirFlowSpecificationMethod.Size = new System.Drawing.Size(175, 21);
			comboBoxAirFlowSpecificationMethod.TabIndex = 1;
			comboBoxAirFlowSpecificationMethod.SelectedIndexChanged += new System.EventHandler(comboBoxAirFlowSpecificationMethod_SelectedIndexChanged);
			labelAirFlowSpecMethod.AutoSize = true;
			labelAirFlowSpecMethod.Location = new System.Drawing.Point(7, 18);
			labelAirFlowSpecMethod.Name = "labelAirFlowSpecMethod";
			labelAirFlowSpecMethod.Size = new System.Drawing.Size(150, 13);
			labelAirFlowSpecMethod.TabIndex = 0;
			labelAirFlowSpecMethod.Text = "Air Flow Specification Method:";
			base.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
			base.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			base.ClientSize = new System.Drawing.Size(367, 486);
			base.ControlBox = false;
			base.Controls.Add(tableLayoutPanel1);
			FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
			Name = "AHUEditorView";
			Text = "AHU Editor";
			tableLayoutPanel1.ResumeLayout(false);
			groupBox1.ResumeLayout(false);
			groupBox1.PerformLayout();
			flowLayoutPanel1.ResumeLayout(false);
			tabControlThermal.ResumeLayout(false);
			tabPageThermal.ResumeLayout(false);
			tabPageThermal.PerformLayout();
			groupBoxCracStatus.ResumeLayout(false);
			groupBoxCracStatus.PerformLayout();
			groupBoxFanData.ResumeLayout(false);
			groupBoxFanData.PerformLayout();
			ResumeLayout(false);
		}
	}
}
