/*
 * Runs a chiller editor dialog that exchanges string-keyed dictionaries with a model in both
 * directions. Incoming commands reach HandleCommandEvent, which picks a private method by command
 * name; that method checks the keys it needs and then fills text boxes, radio buttons and combo
 * boxes. Outgoing changes run the other way: rename, apply, cancel and every combo box selection
 * change build a dictionary, wrap it with CreateCommandEventArgs and send it through
 * FireViewPropertyChanged. The set* helpers turn type and unit strings into fixed combo positions,
 * so their cases must stay in the same order as the Items lists built in InitializeComponent.
 * Filling a combo from incoming data can raise its SelectedIndexChanged handler, which sends an
 * update command back to the model.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Forms.Controllers;

namespace Welvoro.CoolSim.Forms.Views
{
	/// <summary>
	/// The dialog behaviour this class uses comes from ViewBase: DialogResult, Show, Close, Context
	/// and the command helpers. The Context passed to the constructor is also handed to each
	/// coefficient editor opened from the Thermal tab.
	/// </summary>
	public class ChillerEditorView : ViewBase
	{
		/// <summary>
		/// Disposed in Dispose only when it is non-null.
		/// </summary>
		private System.ComponentModel.IContainer components;
        private System.Windows.Forms.GroupBox groupBoxChiller;
        private System.Windows.Forms.Button buttonRename;
        private System.Windows.Forms.TextBox textBoxChillerName;
        private System.Windows.Forms.Label labelChillerName;
        private System.Windows.Forms.Button buttonApply;
        private System.Windows.Forms.Button buttonCancel;
        private System.Windows.Forms.GroupBox groupBoxButton;
        private System.Windows.Forms.TabPage tabPageThermal;
        private System.Windows.Forms.Button buttonChillerEfficiencyPartLoadAdjust;
        private System.Windows.Forms.Button buttonChillerEfficiencyTempAdjust;
        private System.Windows.Forms.Button buttonChillerCapacityTempAdjust;
        private System.Windows.Forms.GroupBox groupBoxChillerStatus;
        private System.Windows.Forms.RadioButton radioButtonChillerOff;
        private System.Windows.Forms.RadioButton radioButtonChillerOn;
        private System.Windows.Forms.ComboBox comboBoxRatedCapacityUnit;
        private System.Windows.Forms.TextBox textBoxRatedCapacity;
        private System.Windows.Forms.TextBox textBoxChillerWaterDeltaT;
        private System.Windows.Forms.TextBox textBoxCondensorWaterSupplyTemp;
        private System.Windows.Forms.TextBox textBoxEnteringWaterTemperature;
        private System.Windows.Forms.Label labelRatedCapacity;
        private System.Windows.Forms.ComboBox comboBoxChillerWaterDeltaT;
        private System.Windows.Forms.Label labelChillerWaterDeltaT;
        private System.Windows.Forms.ComboBox comboBoxCondensorWaterSupplyTempUnit;
        private System.Windows.Forms.Label labelCondensorWaterSupplyTemp;
        private System.Windows.Forms.ComboBox comboBoxWaterTemperatureUnit;
        private System.Windows.Forms.ComboBox comboBoxChillerWaterResetType;
        private System.Windows.Forms.Label labelEnteringWaterTemperature;
        private System.Windows.Forms.Label labelChillerWaterResetType;
        private System.Windows.Forms.ComboBox comboBoxCondensorType;
        private System.Windows.Forms.Label labelCondensorType;
        private System.Windows.Forms.ComboBox comboBoxChillerType;
        private System.Windows.Forms.Label labelChillerType;
        private System.Windows.Forms.TabControl tabControlChiller;

		/// <summary>
        /// Constructor
        /// </summary>
        /// <param name="context">application context</param>
		public ChillerEditorView(ICommContext context):base(context)
		{
            // Must run before any command is handled, because every handler below reads or writes
            // the controls it creates.
            InitializeComponent();
		}
	
		#region Handle command event

		/// <summary>
        /// Handle command event
        /// </summary>
        /// <param name="sender">The model that raised the event.</param>
        /// <param name="args">The CommandEventArgs object or its subclass.</param>
		public override void HandleCommandEvent(Controllers.IModel sender, Comm.Commands.CommandEventArgs args)
		{
            // Command names are matched as exact, case-sensitive strings. A name with no case here
            // falls to default and is ignored without any error.
            switch (args.CommandName)
            {
                case "UpdateAndShowDialog":
                    updateAndShowDialog(args.Data);
                    break;
                case "ManageCondensorsType":
                    manageCondensorsType(args.Data);
                    break;
                case "Invalid":
                    invalid();
                    break;
                case "Refresh":
                    refresh(args.Data);
                    break;
                case "ReloadChillerType":
                    reloadChillerType(args.Data);
                    break;
                case "ReloadCondensorType":
                    reloadCondensorType(args.Data);
                    break;
                case "ReloadChillerWaterResetType":
                    reloadChillerWaterResetType(args.Data);
                    break;
                case "ReloadWaterTempUnit":
                    reloadWaterTempUnit(args.Data);
                    break;
                case "ReloadCondensorWaterSupplyTempUnit":
                    reloadCondensorWaterSupplyTempUnit(args.Data);
                    break;
                case "ReloadChillerWaterDeltaTUnit":
                    reloadChillerWaterDeltaTUnit(args.Data);
                    break;
                case "ReloadRatedCapacityUnit":
                    reloadRatedCapacityUnit(args.Data);
                    break;
                case "ReloadData":
                    reloadData(args.Data);
                    break;
                default:
                    break;
            }
		}

        /// <summary>
        /// The dialog is filled and shown only when all eleven keys are present with the exact runtime
        /// type; a boxed int where a double is expected fails the "is double" test, and then
        /// nothing is updated or shown.
        /// </summary>
        private void updateAndShowDialog(Dictionary<string, object> data)
        {
            //Check if the key exists and the data is valid.
            if (data.ContainsKey("ChillerName") && data["ChillerName"] is string &&
                data.ContainsKey("WaterTemperatureData") && data["WaterTemperatureData"] is double &&
                data.ContainsKey("CondensorWaterSupplyTempData") && data["CondensorWaterSupplyTempData"] is double &&
                data.ContainsKey("ChillerWaterDeltaTData") && data["ChillerWaterDeltaTData"] is double &&
                data.ContainsKey("RatedCapacityData") && data["RatedCapacityData"] is double &&
                data.ContainsKey("ChillerType") && data["ChillerType"] is string &&
                data.ContainsKey("CondensorType") && data["CondensorType"] is string &&
                data.ContainsKey("ChillerWaterResetType") && data["ChillerWaterResetType"] is string &&
                data.ContainsKey("TemperatureUnits") && data["TemperatureUnits"] is string &&
                data.ContainsKey("CoolingCapacityUnits") && data["CoolingCapacityUnits"] is string &&
                data.ContainsKey("ChillerOnModeData") && data["ChillerOnModeData"] is BoolComm)
            {
                // These casts cannot throw, because the condition above already tested each
                // value's runtime type.
                string chillerName = (string)data["ChillerName"];
                double waterTemperatureData = (double)data["WaterTemperatureData"];
                double condensorWaterSupplyTempData = (double)data["CondensorWaterSupplyTempData"];
                double chillerWaterDeltaTData = (double)data["ChillerWaterDeltaTData"];
                double ratedCapacityData = (double)data["RatedCapacityData"];
                string chillerType = (string)data["ChillerType"];
                string condensorType = (string)data["CondensorType"];
                string chillerWaterResetType = (string)data["ChillerWaterResetType"];
                string temperatureUnits = (string)data["TemperatureUnits"];
                string coolingCapacityUnits = (string)data["CoolingCapacityUnits"];

                textBoxChillerName.Text = chillerName.ToString();
                textBoxEnteringWaterTemperature.Text = waterTemperatureData.ToString();
                textBoxCondensorWaterSupplyTemp.Text = condensorWaterSupplyTempData.ToString();
                textBoxChillerWaterDeltaT.Text = chillerWaterDeltaTData.ToString();
                textBoxRatedCapacity.Text = ratedCapacityData.ToString();
                // Only the On button is set here. radioButtonChillerOn_CheckedChanged sets the Off
                // button when this value actually changes.
                radioButtonChillerOn.Checked = ((BoolComm)data["ChillerOnModeData"]).Value;
                // Each setter below changes SelectedIndex and may raise that combo's
                // SelectedIndexChanged handler. That handler sends an Update command back to the
                // model while the dialog is still being filled.
                setChillerType(chillerType);
                // Runs after setChillerType because its choice depends on the chiller type string.
                // For example, "Water Cooled" with "Centrifugal" selects index 0, while "Water
                // Cooled" with "Screw" selects index 1.
                setCondensorType(condensorType, chillerType);
                setchillerWaterResetType(chillerWaterResetType);
                setWaterTemperatureUnit(temperatureUnits);
                // One temperatureUnits string drives all three temperature unit combos, so they
                // always open on the same unit.
                setCondensorWaterSupplyTempUnit(temperatureUnits);
                setChillerWaterDeltaTUnit(temperatureUnits);
                setCoolingCapacity(coolingCapacityUnits);
                
                // Set before showing. buttonApply_Click sets it to OK again on close, and
                // buttonCancel_Click replaces it with Cancel.
                DialogResult = System.Windows.Forms.DialogResult.OK;
                Show();
            }
        }

        /// <summary>
        /// Binds the condensor combo to the given array in place of the designer's two Items. From
        /// then on, setCondensorType's indices point to positions in this array, so the array order
        /// decides what index 0 and 1 mean. A missing key or a value that is not a string[] leaves
        /// the combo unchanged.
        /// </summary>
        private void manageCondensorsType(Dictionary<string, object> data)
        {
            if (data.ContainsKey("Condensors") && data["Condensors"] is string[])
            {
                string[] condensorType = data["Condensors"] as string[];
                comboBoxCondensorType.DataSource = condensorType;
            }
        }

        /// <summary>
        /// Maps a type name to its position in the designer list (Reciprocating, Screw, Scroll,
        /// Centrifugal). Any other string falls back to index 0, and so does null, because a switch
        /// on a null string takes the default branch.
        /// </summary>
        private void setChillerType(string type)
        {
            switch(type)
            {
                case "Reciprocating":
                    comboBoxChillerType.SelectedIndex = 0;
                    break;
                case "Screw":
                    comboBoxChillerType.SelectedIndex = 1;
                    break;
                case "Scroll":
                    comboBoxChillerType.SelectedIndex = 2;
                    break;
                case "Centrifugal":
                    comboBoxChillerType.SelectedIndex = 3;
                    break;
                default:
                    comboBoxChillerType.SelectedIndex = 0;
                    break;
            }
        }

        /// <summary>
        /// "Air Cooled" and unknown names select index 0. "Water Cooled" selects index 1 unless the
        /// chiller type is "Centrifugal", in which case index 0 is selected.
        /// </summary>
        private void setCondensorType(string type, string chillerType)
        {
            switch(type)
            {
                case "Air Cooled":
                    comboBoxCondensorType.SelectedIndex = 0;
                    break;
                case "Water Cooled":
                    if (chillerType == "Centrifugal")
                    {
                        comboBoxCondensorType.SelectedIndex = 0;
                    }
                    else
                    {
                        comboBoxCondensorType.SelectedIndex = 1;
                    }
                    break;
                default:
                    comboBoxCondensorType.SelectedIndex = 0;
                    break;
            }
        }

        /// <summary>
        /// "Fixed" gives 0 and "Based on DBT" gives 1. Any other string, including different
        /// casing, falls back to 0.
        /// </summary>
        private void setchillerWaterResetType(string type)
        {
            switch(type)
            {
                case "Fixed":
                    comboBoxChillerWaterResetType.SelectedIndex = 0;
                    break;
                case "Based on DBT":
                    comboBoxChillerWaterResetType.SelectedIndex = 1;
                    break;
                default:
                    comboBoxChillerWaterResetType.SelectedIndex = 0;
                    break;
            }
        }

        /// <summary>
        /// Cases follow the Items order K, R, F, C, so "F" selects 2. An unknown unit falls back to
        /// "K" at index 0.
        /// </summary>
        private void setWaterTemperatureUnit(string unit)
        {
            switch(unit)
            {
                case "K":
                    comboBoxWaterTemperatureUnit.SelectedIndex = 0;
                    break;
                case "R":
                    comboBoxWaterTemperatureUnit.SelectedIndex = 1;
                    break;
                case "F":
                    comboBoxWaterTemperatureUnit.SelectedIndex = 2;
                    break;
                case "C":
                    comboBoxWaterTemperatureUnit.SelectedIndex = 3;
                    break;
                default:
                    comboBoxWaterTemperatureUnit.SelectedIndex = 0;
                    break;
            }
        }

        /// <summary>
        /// Uses the same K, R, F, C positions as setWaterTemperatureUnit; the two must change
        /// together with the Items lists.
        /// </summary>
        private void setCondensorWaterSupplyTempUnit(string unit)
        {
            switch(unit)
            {
                case "K":
                    comboBoxCondensorWaterSupplyTempUnit.SelectedIndex = 0;
                    break;
                case "R":
                    comboBoxCondensorWaterSupplyTempUnit.SelectedIndex = 1;
                    break;
                case "F":
                    comboBoxCondensorWaterSupplyTempUnit.SelectedIndex = 2;
                    break;
                case "C":
                    comboBoxCondensorWaterSupplyTempUnit.SelectedIndex = 3;
                    break;
                default:
                    comboBoxCondensorWaterSupplyTempUnit.SelectedIndex = 0;
                    break;
            }
        }

        /// <summary>
        /// Uses the same K, R, F, C positions as the two temperature unit setters above.
        /// </summary>
        private void setChillerWaterDeltaTUnit(string unit)
        {
            switch(unit)
            {
                case "K":
                    comboBoxChillerWaterDeltaT.SelectedIndex = 0;
                    break;
                case "R":
                    comboBoxChillerWaterDeltaT.SelectedIndex = 1;
                    break;
                case "F":
                    comboBoxChillerWaterDeltaT.SelectedIndex = 2;
                    break;
                case "C":
                    comboBoxChillerWaterDeltaT.SelectedIndex = 3;
                    break;
                default:
                    comboBoxChillerWaterDeltaT.SelectedIndex = 0;
                    break;
            }
        }

        /// <summary>
        /// Positions follow the seven Items from "W" to "kW", so "kW" selects 6. Matching is
        /// case-sensitive, so "KW" falls to the default and selects "W".
        /// </summary>
        private void setCoolingCapacity(string unit)
        {
            switch(unit)
            {
                case "W":
                    comboBoxRatedCapacityUnit.SelectedIndex = 0;
                    break;
                case "erg/s":
                    comboBoxRatedCapacityUnit.SelectedIndex = 1;
                    break;
                case "ft-lbf/s":
                    comboBoxRatedCapacityUnit.SelectedIndex = 2;
                    break;
                case "Btu/h":
                    comboBoxRatedCapacityUnit.SelectedIndex = 3;
                    break;
                case "hp":
                    comboBoxRatedCapacityUnit.SelectedIndex = 4;
                    break;
                case "ton":
                    comboBoxRatedCapacityUnit.SelectedIndex = 5;
                    break;
                case "kW":
                    comboBoxRatedCapacityUnit.SelectedIndex = 6;
                    break;
                default:
                    comboBoxRatedCapacityUnit.SelectedIndex = 0;
                    break;
            }
        }

        private void invalid()
        {
			// Only warns the user. No field is changed and the dialog stays open, so the entries
			// can be corrected and applied again.
			DaylightMessageBox.Show("Some values aren't valid.\nCheck the entries, then try again.", "CoolSim", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }

        private void refresh(Dictionary<string, object> data)
        {
            // Only the name is refreshed. A value that is not a string becomes null through "as",
            // and setting null on a TextBox leaves it empty.
            if (data.ContainsKey("ChillerName"))
            {
                textBoxChillerName.Text = data["ChillerName"] as string;
            }
        }

        /// <summary>
        /// Selects by item text instead of by position as setChillerType does, so the string must
        /// match an item in the combo exactly.
        /// </summary>
        private void reloadChillerType(Dictionary<string, object> data)
        {
            if (data.ContainsKey("ReloadedChillerType") && data["ReloadedChillerType"] is string)
            {
                string chillerType = Convert.ToString(data["ReloadedChillerType"]);
                comboBoxChillerType.Text = chillerType;
            }
        }

        /// <summary>
        /// Matches against whatever list the condensor combo holds now, including an array bound by
        /// manageCondensorsType.
        /// </summary>
        private void reloadCondensorType(Dictionary<string, object> data)
        {
            if (data.ContainsKey("ReloadedCondensorType") && data["ReloadedCondensorType"] is string)
            {
                string condensorType = Convert.ToString(data["ReloadedCondensorType"]);
                comboBoxCondensorType.Text = condensorType;
            }
        }

        /// <summary>
        /// Selects the reset type by its display text, so the reloaded string must equal "Fixed" or
        /// "Based on DBT".
        /// </summary>
        private void reloadChillerWaterResetType(Dictionary<string, object> data)
        {
            if (data.ContainsKey("ReloadedChillerWaterResetType") && data["ReloadedChillerWaterResetType"] is string)
            {
                string chillerWaterResetType = Convert.ToString(data["ReloadedChillerWaterResetType"]);
                comboBoxChillerWaterResetType.Text = chillerWaterResetType;
            }
        }

        /// <summary>
        /// Only checks that both keys exist; their types are not tested. Both conversions run
        /// before any control is touched, so a failure leaves unit and value unchanged. For
        /// example, the value "abc" throws FormatException, which the empty catch swallows. A null
        /// value converts to 0 and displays "0", and a boxed int such as 20 becomes 20.0.
        /// </summary>
        private void reloadWaterTempUnit(Dictionary<string, object> data)
        {
            if (data.ContainsKey("ReloadedWaterTempUnit") && data.ContainsKey("ReloadedWaterTempValue"))
            {
                try
                {
                    string waterTemperatureUnit = Convert.ToString(data["ReloadedWaterTempUnit"]);
                    double waterTemperatureValue = Convert.ToDouble(data["ReloadedWaterTempValue"]);

                    comboBoxWaterTemperatureUnit.Text = waterTemperatureUnit;
                    textBoxEnteringWaterTemperature.Text = waterTemperatureValue.ToString();
                }
                catch { }
            }
        }

        /// <summary>
        /// Same pattern as reloadWaterTempUnit: both conversions run first, and any failure is
        /// swallowed with both controls unchanged.
        /// </summary>
        private void reloadCondensorWaterSupplyTempUnit(Dictionary<string, object> data)
        {
            if (data.ContainsKey("ReloadedCondensorWaterSupplyTempUnit") && data.ContainsKey("ReloadedCondensorWaterSupplyTempValue"))
            {
                try
                {
                    string condensorWaterSupplyTempUnit = Convert.ToString(data["ReloadedCondensorWaterSupplyTempUnit"]);
                    double condensorWaterSupplyTempValue = Convert.ToDouble(data["ReloadedCondensorWaterSupplyTempValue"]);

                    comboBoxCondensorWaterSupplyTempUnit.Text = condensorWaterSupplyTempUnit;
                    textBoxCondensorWaterSupplyTemp.Text = condensorWaterSupplyTempValue.ToString();
                }
                catch { }
            }
        }

        /// <summary>
        /// Same pattern: unit and delta T value are converted first and assigned only if both
        /// conversions succeed.
        /// </summary>
        private void reloadChillerWaterDeltaTUnit(Dictionary<string, object> data)
        {
            if (data.ContainsKey("ReloadedChillerWaterDeltaTUnit") && data.ContainsKey("ReloadedChillerWaterDeltaTValue"))
            {
                try
                {
                    string chillerWaterDeltaTUnit = Convert.ToString(data["ReloadedChillerWaterDeltaTUnit"]);
                    double chillerWaterDeltaTValue = Convert.ToDouble(data["ReloadedChillerWaterDeltaTValue"]);

                    comboBoxChillerWaterDeltaT.Text = chillerWaterDeltaTUnit;
                    textBoxChillerWaterDeltaT.Text = chillerWaterDeltaTValue.ToString();
                }
                catch { }
            }
        }

        /// <summary>
        /// Same pattern: a non-numeric capacity value leaves both the unit combo and the capacity
        /// box unchanged.
        /// </summary>
        private void reloadRatedCapacityUnit(Dictionary<string, object> data)
        {
            if (data.ContainsKey("ReloadedRatedCapacityUnit") && data.ContainsKey("ReloadedRatedCapacityValue"))
            {
                try
                {
                    string ratedCapacityUnit = Convert.ToString(data["ReloadedRatedCapacityUnit"]);
                    double ratedCapacityValue = Convert.ToDouble(data["ReloadedRatedCapacityValue"]);

                    comboBoxRatedCapacityUnit.Text = ratedCapacityUnit;
                    textBoxRatedCapacity.Text = ratedCapacityValue.ToString();
                }
                catch { }
            }
        }

        /// <summary>
        /// Unlike updateAndShowDialog, this expects the on-mode as a plain bool, not a BoolComm,
        /// and it touches no name, type or unit. If any key is missing or has another type, nothing
        /// is updated.
        /// </summary>
        private void reloadData(Dictionary<string, object> data)
        {
            if(data.ContainsKey("ReloadedWaterTemperatureData") && data["ReloadedWaterTemperatureData"] is double &&
                data.ContainsKey("ReloadedCondensorWaterSupplyTempData") && data["ReloadedCondensorWaterSupplyTempData"] is double &&
                data.ContainsKey("ReloadedChillerWaterDeltaTData") && data["ReloadedChillerWaterDeltaTData"] is double &&
                data.ContainsKey("ReloadedRatedCapacityData") && data["ReloadedRatedCapacityData"] is double &&
                data.ContainsKey("ReloadedChillerOnMode") && data["ReloadedChillerOnMode"] is bool)
            {
                double waterTemperatureData = (double)data["ReloadedWaterTemperatureData"];
                double condensorWaterSupplyTempData = (double)data["ReloadedCondensorWaterSupplyTempData"];
                double chillerWaterDeltaTData = (double)data["ReloadedChillerWaterDeltaTData"];
                double ratedCapacityData = (double)data["ReloadedRatedCapacityData"];
                bool chillerOnMode = (bool)data["ReloadedChillerOnMode"];

                textBoxEnteringWaterTemperature.Text = waterTemperatureData.ToString();
                textBoxCondensorWaterSupplyTemp.Text = condensorWaterSupplyTempData.ToString();
                textBoxChillerWaterDeltaT.Text = chillerWaterDeltaTData.ToString();
                textBoxRatedCapacity.Text = ratedCapacityData.ToString();
                radioButtonChillerOn.Checked = chillerOnMode;
                // Set explicitly because the On handler only fires when the checked state changes.
                // This keeps Off the opposite of On even when On already had the new value.
                radioButtonChillerOff.Checked = !radioButtonChillerOn.Checked;
            }
        }

        #endregion

        #region Event handlers

        /// <summary>
        /// Sends only the name, under the same "ChillerName" key that refresh reads.
        /// </summary>
        void buttonRename_Click(object sender, EventArgs e)
        {
            Dictionary<string, object> data = new Dictionary<string, object>();

            //Clean the name.
            textBoxChillerName.Text = ViewBase.paraAllignedName(textBoxChillerName.Text);

            //Send the event reporting the renaming and sending the data.
            data.Add("ChillerName", textBoxChillerName.Text);
            var args = this.CreateCommandEventArgs("UpdateName", data);
            FireViewPropertyChanged(this, args);
        }

        /// <summary>
        /// Fires for user picks and for programmatic changes from the set* and reload* methods. It
        /// sends the selected item's display text rather than its index.
        /// </summary>
        void comboBoxChillerType_SelectedIndexChanged(object sender, EventArgs e)
        {
            var args = this.CreateCommandEventArgs("UpdateChillerType", new Dictionary<string, object>()
            {
                { "ChillerType", comboBoxChillerType.Text }
            });
            FireViewPropertyChanged(this, args);
        }

        /// <summary>
        /// After manageCondensorsType binds an array, Text is the selected array entry.
        /// </summary>
        void comboBoxCondensorType_SelectedIndexChanged(object sender, EventArgs e)
        {
            var args = this.CreateCommandEventArgs("UpdateCondensorType", new Dictionary<string, object>()
            {
                { "CondensorType", comboBoxCondensorType.Text }
            });
            FireViewPropertyChanged(this, args);
        }

        /// <summary>
        /// Sends the reset type text, for example "Based on DBT".
        /// </summary>
        void comboBoxChillerWaterResetType_SelectedIndexChanged(object sender, EventArgs e)
        {
            var args = this.CreateCommandEventArgs("UpdateChillerWaterResetType", new Dictionary<string, object>()
            {
                { "ChillerWaterResetType", comboBoxChillerWaterResetType.Text }
            });
            FireViewPropertyChanged(this, args);
        }

        /// <summary>
        /// Sends only the unit text. Any converted value comes back through a ReloadWaterTempUnit
        /// command handled by reloadWaterTempUnit.
        /// </summary>
        void comboBoxWaterTemperatureUnit_SelectedIndexChanged(object sender, EventArgs e)
        {
            var args = this.CreateCommandEventArgs("UpdateWaterTempUnit", new Dictionary<string, object>()
            {
                { "WaterTempUnit", comboBoxWaterTemperatureUnit.Text }
            });
            FireViewPropertyChanged(this, args);
        }

        /// <summary>
        /// Sends only the unit text; reloadCondensorWaterSupplyTempUnit handles any reply.
        /// </summary>
        void comboBoxCondensorWaterSupplyTempUnit_SelectedIndexChanged(object sender, EventArgs e)
        {
            var args = this.CreateCommandEventArgs("UpdateCondensorWaterSupplyTempUnit", new Dictionary<string, object>()
            {
                { "CondensorWaterSupplyTempUnit", comboBoxCondensorWaterSupplyTempUnit.Text }
            });
            FireViewPropertyChanged(this, args);
        }

        /// <summary>
        /// Sends only the unit text; reloadChillerWaterDeltaTUnit handles any reply.
        /// </summary>
        void comboBoxChillerWaterDeltaT_SelectedIndexChanged(object sender, EventArgs e)
        {
            var args = this.CreateCommandEventArgs("UpdateChillerWaterDeltaTUnit", new Dictionary<string, object>()
            {
                { "ChillerWaterDeltaTUnit", comboBoxChillerWaterDeltaT.Text }
            });
            FireViewPropertyChanged(this, args);
        }

        /// <summary>
        /// Sends only the unit text; reloadRatedCapacityUnit handles any reply.
        /// </summary>
        void comboBoxRatedCapacityUnit_SelectedIndexChanged(object sender, EventArgs e)
        {
            var args = this.CreateCommandEventArgs("UpdateRatedCapacityUnit", new Dictionary<string, object>(){
                { "RatedCapacityUnit", comboBoxRatedCapacityUnit.Text }
            });
            FireViewPropertyChanged(this, args);
        }

        void buttonApply_Click(object sender, EventArgs e)
        {
            // All four numeric boxes are parsed before anything is sent. For example, "12a" or an
            // empty box throws FormatException, the empty catch swallows it, no UpdateData is
            // sent, and the dialog stays open.
            try
            {
                double waterTemperatureData = Convert.ToDouble(textBoxEnteringWaterTemperature.Text);
                double condensorWaterSupplyTempData = Convert.ToDouble(textBoxCondensorWaterSupplyTemp.Text);
                double chillerWaterDeltaTData = Convert.ToDouble(textBoxChillerWaterDeltaT.Text);
                double ratedCapacityData = Convert.ToDouble(textBoxRatedCapacity.Text);
                // On-mode is sent as a plain bool. Units and the name are not included, because
                // the combo handlers and the Rename button send them on their own.
                bool chillerOnMode = radioButtonChillerOn.Checked;
                string chillerType = comboBoxChillerType.Text;
                string condensorType = comboBoxCondensorType.Text;
                string chillerWaterResetType = comboBoxChillerWaterResetType.Text;
            
                Dictionary<string, object> data = new Dictionary<string, object>()
                {
                    { "WaterTemperatureData", waterTemperatureData },
                    { "CondensorWaterSupplyTempData", condensorWaterSupplyTempData },
                    { "ChillerWaterDeltaTData", chillerWaterDeltaTData },
                    { "RatedCapacityData", ratedCapacityData },
                    { "ChillerOnMode", chillerOnMode },
                    { "ChillerType", chillerType },
                    { "CondensorType", condensorType },
                    { "ChillerWaterResetType", chillerWaterResetType }
                };
                var args = this.CreateCommandEventArgs("UpdateData", data);
                FireViewPropertyChanged(this, args);

                // Reached only after the parse succeeded and the update was sent.
                DialogResult = System.Windows.Forms.DialogResult.OK;
                Close();
            }
            catch { }
        }

        void buttonCancel_Click(object sender, EventArgs e)
        {
            // Sends an empty dictionary. The command name alone is the signal, and it is sent
            // before the dialog closes.
            var args = this.CreateCommandEventArgs("RestoreData", new Dictionary<string, object>());
            FireViewPropertyChanged(this, args);
            
            DialogResult = System.Windows.Forms.DialogResult.Cancel;
            Close();
        }

        void buttonChillerCapacityTempAdjust_Click(object sender, EventArgs e)
        {
            // A new editor is built on every click and given this view's Context, so repeated
            // clicks create separate instances.
            ChillerCoefficientTableEditor chillerCoefficientTableEditor = new ChillerCoefficientTableEditor(this.Context);
            chillerCoefficientTableEditor.Load();
        }

        void buttonChillerEfficiencyTempAdjust_Click(object sender, EventArgs e)
        {
            // Built fresh on each click with the shared Context, like the capacity editor.
            ChillerEfficiencyTempEditor chillerEfficiencyTempEditor = new ChillerEfficiencyTempEditor(this.Context);
            chillerEfficiencyTempEditor.Load();
        }

        void buttonChillerEfficiencyPartLoadAdjust_Click(object sender, EventArgs e)
        {
            // Built fresh on each click with the shared Context, like the other two editors.
            ChillerEfficiencyPartLoadEditor chillerEfficiencyPartLoadEditor = new ChillerEfficiencyPartLoadEditor(this.Context);
            chillerEfficiencyPartLoadEditor.Load();
        }

        /// <summary>
        /// The two handlers keep the pair opposite. When the user checks Off, the Off handler
        /// clears On. The On handler then sets Off to true, which it already is, so no further
        /// event fires and the exchange stops after one step.
        /// </summary>
        void radioButtonChillerOn_CheckedChanged(object sender, EventArgs e)
        {
            if (radioButtonChillerOn.Checked)
            {
                radioButtonChillerOff.Checked = false;
            }
            else
            {
                radioButtonChillerOff.Checked = true;
            }
        }

        /// <summary>
        /// Mirror of radioButtonChillerOn_CheckedChanged.
        /// </summary>
        void radioButtonChillerOff_CheckedChanged(object sender, EventArgs e)
        {
            if (radioButtonChillerOff.Checked)
            {
                radioButtonChillerOn.Checked = false;
            }
            else
            {
                radioButtonChillerOn.Checked = true;
            }
        }

        #endregion


        #region Custom methods

        /// <summary>
        /// Releases the unmanaged resources used by the Form and optionally releases the managed resources.
        /// </summary>
        /// <param name="disposing">
        /// true to release both managed and unmanaged resources; false to release only unmanaged resources.
        /// </param>
        protected override void Dispose(bool disposing)
        {
            // The components container is disposed only on an explicit dispose, never when the
            // object is being finalized.
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// This method is required for Windows Forms designer support.
        /// Do not change the method contents inside the source code editor. The Forms designer might
        /// not be able to load this method if it was changed manually.
        /// </summary>
        private void InitializeComponent()
        {
            this.groupBoxChiller = new System.Windows.Forms.GroupBox();
            this.buttonRename = new System.Windows.Forms.Button();
            this.textBoxChillerName = new System.Windows.Forms.TextBox();
            this.labelChillerName = new System.Windows.Forms.Label();
            this.buttonApply = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.groupBoxButton = new System.Windows.Forms.GroupBox();
            this.tabPageThermal = new System.Windows.Forms.TabPage();
            this.buttonChillerEfficiencyPartLoadAdjust = new System.Windows.Forms.Button();
            this.buttonChillerEfficiencyTempAdjust = new System.Windows.Forms.Button();
            this.buttonChillerCapacityTempAdjust = new System.Windows.Forms.Button();
            this.groupBoxChillerStatus = new System.Windows.Forms.GroupBox();
            this.radioButtonChillerOff = new System.Windows.Forms.RadioButton();
            this.radioButtonChillerOn = new System.Windows.Forms.RadioButton();
            this.comboBoxRatedCapacityUnit = new System.Windows.Forms.ComboBox();
            this.textBoxRatedCapacity = new System.Windows.Forms.TextBox();
            this.textBoxChillerWaterDeltaT = new System.Windows.Forms.TextBox();
            this.textBoxCondensorWaterSupplyTemp = new System.Windows.Forms.TextBox();
            this.textBoxEnteringWaterTemperature = new System.Windows.Forms.TextBox();
            this.labelRatedCapacity = new System.Windows.Forms.Label();
            this.comboBoxChillerWaterDeltaT = new System.Windows.Forms.ComboBox();
            this.labelChillerWaterDeltaT = new System.Windows.Forms.Label();
            this.comboBoxCondensorWaterSupplyTempUnit = new System.Windows.Forms.ComboBox();
            this.labelCondensorWaterSupplyTemp = new System.Windows.Forms.Label();
            this.comboBoxWaterTemperatureUnit = new System.Windows.Forms.ComboBox();
            this.comboBoxChillerWaterResetType = new System.Windows.Forms.ComboBox();
            this.labelEnteringWaterTemperature = new System.Windows.Forms.Label();
            this.labelChillerWaterResetType = new System.Windows.Forms.Label();
            this.comboBoxCondensorType = new System.Windows.Forms.ComboBox();
            this.labelCondensorType = new System.Windows.Forms.Label();
            this.comboBoxChillerType = new System.Windows.Forms.ComboBox();
            this.labelChillerType = new System.Windows.Forms.Label();
            this.tabControlChiller = new System.Windows.Forms.TabControl();
            this.groupBoxChiller.SuspendLayout();
            this.groupBoxButton.SuspendLayout();
            this.tabPageThermal.SuspendLayout();
            this.groupBoxChillerStatus.SuspendLayout();
            this.tabControlChiller.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBoxChiller
            // 
            this.groupBoxChiller.Controls.Add(this.buttonRename);
            this.groupBoxChiller.Controls.Add(this.textBoxChillerName);
            this.groupBoxChiller.Controls.Add(this.labelChillerName);
            this.groupBoxChiller.Dock = System.Windows.Forms.DockStyle.Top;
            this.groupBoxChiller.Location = new System.Drawing.Point(0, 0);
            this.groupBoxChiller.Name = "groupBoxChiller";
            this.groupBoxChiller.Size = new System.Drawing.Size(339, 40);
            this.groupBoxChiller.TabIndex = 1;
            this.groupBoxChiller.TabStop = false;
            // 
            // buttonRename
            // 
            this.buttonRename.Location = new System.Drawing.Point(254, 12);
            this.buttonRename.Name = "buttonRename";
            this.buttonRename.Size = new System.Drawing.Size(75, 23);
            this.buttonRename.TabIndex = 5;
            this.buttonRename.Text = "Rename";
            this.buttonRename.UseVisualStyleBackColor = true;
            this.buttonRename.Click += new System.EventHandler(this.buttonRename_Click);
            // 
            // textBoxChillerName
            // 
            this.textBoxChillerName.Location = new System.Drawing.Point(93, 13);
            this.textBoxChillerName.Name = "textBoxChillerName";
            this.textBoxChillerName.Size = new System.Drawing.Size(155, 20);
            this.textBoxChillerName.TabIndex = 4;
            // 
            // labelChillerName
            // 
            this.labelChillerName.AutoSize = true;
            this.labelChillerName.Location = new System.Drawing.Point(9, 20);
            this.labelChillerName.Name = "labelChillerName";
            this.labelChillerName.Size = new System.Drawing.Size(69, 13);
            this.labelChillerName.TabIndex = 3;
            this.labelChillerName.Text = "Chiller Name:";
            // 
            // buttonApply
            // 
            this.buttonApply.Location = new System.Drawing.Point(165, 12);
            this.buttonApply.Name = "buttonApply";
            this.buttonApply.Size = new System.Drawing.Size(75, 23);
            this.buttonApply.TabIndex = 2;
            this.buttonApply.Text = "Apply";
            this.buttonApply.UseVisualStyleBackColor = true;
            this.buttonApply.Click += new System.EventHandler(this.buttonApply_Click);
            // 
            // buttonCancel
            // 
            this.buttonCancel.Location = new System.Drawing.Point(249, 12);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(75, 23);
            this.buttonCancel.TabIndex = 3;
            this.buttonCancel.Text = "Cancel";
            this.buttonCancel.UseVisualStyleBackColor = true;
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // groupBoxButton
            // 
            this.groupBoxButton.Controls.Add(this.buttonCancel);
            this.groupBoxButton.Controls.Add(this.buttonApply);
            this.groupBoxButton.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.groupBoxButton.Location = new System.Drawing.Point(0, 448);
            this.groupBoxButton.Name = "groupBoxButton";
            this.groupBoxButton.Size = new System.Drawing.Size(339, 45);
            this.groupBoxButton.TabIndex = 4;
            this.groupBoxButton.TabStop = false;
            // 
            // tabPageThermal
            // 
            this.tabPageThermal.Controls.Add(this.buttonChillerEfficiencyPartLoadAdjust);
            this.tabPageThermal.Controls.Add(this.buttonChillerEfficiencyTempAdjust);
            this.tabPageThermal.Controls.Add(this.buttonChillerCapacityTempAdjust);
            this.tabPageThermal.Controls.Add(this.groupBoxChillerStatus);
            this.tabPageThermal.Controls.Add(this.comboBoxRatedCapacityUnit);
            this.tabPageThermal.Controls.Add(this.textBoxRatedCapacity);
            this.tabPageThermal.Controls.Add(this.textBoxChillerWaterDeltaT);
            this.tabPageThermal.Controls.Add(this.textBoxCondensorWaterSupplyTemp);
            this.tabPageThermal.Controls.Add(this.textBoxEnteringWaterTemperature);
            this.tabPageThermal.Controls.Add(this.labelRatedCapacity);
            this.tabPageThermal.Controls.Add(this.comboBoxChillerWaterDeltaT);
            this.tabPageThermal.Controls.Add(this.labelChillerWaterDeltaT);
            this.tabPageThermal.Controls.Add(this.comboBoxCondensorWaterSupplyTempUnit);
            this.tabPageThermal.Controls.Add(this.labelCondensorWaterSupplyTemp);
            this.tabPageThermal.Controls.Add(this.comboBoxWaterTemperatureUnit);
            this.tabPageThermal.Controls.Add(this.comboBoxChillerWaterResetType);
            this.tabPageThermal.Controls.Add(this.labelEnteringWaterTemperature);
            this.tabPageThermal.Controls.Add(this.labelChillerWaterResetType);
            this.tabPageThermal.Controls.Add(this.comboBoxCondensorType);
            this.tabPageThermal.Controls.Add(this.labelCondensorType);
            this.tabPageThermal.Controls.Add(this.comboBoxChillerType);
            this.tabPageThermal.Controls.Add(this.labelChillerType);
            this.tabPageThermal.Location = new System.Drawing.Point(4, 22);
            this.tabPageThermal.Name = "tabPageThermal";
            this.tabPageThermal.Padding = new System.Windows.Forms.Padding(3);
            this.tabPageThermal.Size = new System.Drawing.Size(332, 379);
            this.tabPageThermal.TabIndex = 0;
            this.tabPageThermal.Text = "Thermal";
            this.tabPageThermal.UseVisualStyleBackColor = true;
            // 
            // buttonChillerEfficiencyPartLoadAdjust
            // 
            this.buttonChillerEfficiencyPartLoadAdjust.Location = new System.Drawing.Point(235, 259);
            this.buttonChillerEfficiencyPartLoadAdjust.Name = "buttonChillerEfficiencyPartLoadAdjust";
            this.buttonChillerEfficiencyPartLoadAdjust.Size = new System.Drawing.Size(88, 60);
            this.buttonChillerEfficiencyPartLoadAdjust.TabIndex = 26;
            this.buttonChillerEfficiencyPartLoadAdjust.Text = "Chiller Efficiency Part Load Adjustment";
            this.buttonChillerEfficiencyPartLoadAdjust.UseVisualStyleBackColor = true;
            this.buttonChillerEfficiencyPartLoadAdjust.Click += new System.EventHandler(this.buttonChillerEfficiencyPartLoadAdjust_Click);
            // 
            // buttonChillerEfficiencyTempAdjust
            // 
            this.buttonChillerEfficiencyTempAdjust.Location = new System.Drawing.Point(126, 259);
            this.buttonChillerEfficiencyTempAdjust.Name = "buttonChillerEfficiencyTempAdjust";
            this.buttonChillerEfficiencyTempAdjust.Size = new System.Drawing.Size(88, 60);
            this.buttonChillerEfficiencyTempAdjust.TabIndex = 25;
            this.buttonChillerEfficiencyTempAdjust.Text = "Chiller Efficiency Temperature Adjustment";
            this.buttonChillerEfficiencyTempAdjust.UseVisualStyleBackColor = true;
            this.buttonChillerEfficiencyTempAdjust.Click += new System.EventHandler(this.buttonChillerEfficiencyTempAdjust_Click);
            // 
            // buttonChillerCapacityTempAdjust
            // 
            this.buttonChillerCapacityTempAdjust.Location = new System.Drawing.Point(9, 259);
            this.buttonChillerCapacityTempAdjust.Name = "buttonChillerCapacityTempAdjust";
            this.buttonChillerCapacityTempAdjust.Size = new System.Drawing.Size(88, 60);
            this.buttonChillerCapacityTempAdjust.TabIndex = 24;
            this.buttonChillerCapacityTempAdjust.Text = "Chiller Capacity Temperature Adjustment";
            this.buttonChillerCapacityTempAdjust.UseVisualStyleBackColor = true;
            this.buttonChillerCapacityTempAdjust.Click += new System.EventHandler(this.buttonChillerCapacityTempAdjust_Click);
            // 
            // groupBoxChillerStatus
            // 
            this.groupBoxChillerStatus.Controls.Add(this.radioButtonChillerOff);
            this.groupBoxChillerStatus.Controls.Add(this.radioButtonChillerOn);
            this.groupBoxChillerStatus.Location = new System.Drawing.Point(9, 325);
            this.groupBoxChillerStatus.Name = "groupBoxChillerStatus";
            this.groupBoxChillerStatus.Size = new System.Drawing.Size(314, 45);
            this.groupBoxChillerStatus.TabIndex = 23;
            this.groupBoxChillerStatus.TabStop = false;
            this.groupBoxChillerStatus.Text = "Chiller Status";
            // 
            // radioButtonChillerOff
            // 
            this.radioButtonChillerOff.AutoSize = true;
            this.radioButtonChillerOff.Location = new System.Drawing.Point(117, 17);
            this.radioButtonChillerOff.Name = "radioButtonChillerOff";
            this.radioButtonChillerOff.Size = new System.Drawing.Size(70, 17);
            this.radioButtonChillerOff.TabIndex = 1;
            this.radioButtonChillerOff.Text = "Chiller Off";
            this.radioButtonChillerOff.UseVisualStyleBackColor = true;
            this.radioButtonChillerOff.CheckedChanged += new System.EventHandler(this.radioButtonChillerOff_CheckedChanged);
            // 
            // radioButtonChillerOn
            // 
            this.radioButtonChillerOn.AutoSize = true;
            this.radioButtonChillerOn.Checked = true;
            this.radioButtonChillerOn.Location = new System.Drawing.Point(6, 17);
            this.radioButtonChillerOn.Name = "radioButtonChillerOn";
            this.radioButtonChillerOn.Size = new System.Drawing.Size(70, 17);
            this.radioButtonChillerOn.TabIndex = 0;
            this.radioButtonChillerOn.TabStop = true;
            this.radioButtonChillerOn.Text = "Chiller On";
            this.radioButtonChillerOn.UseVisualStyleBackColor = true;
            this.radioButtonChillerOn.CheckedChanged += new System.EventHandler(this.radioButtonChillerOn_CheckedChanged);
            // 
            // comboBoxRatedCapacityUnit
            // 
            this.comboBoxRatedCapacityUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxRatedCapacityUnit.FormattingEnabled = true;
            this.comboBoxRatedCapacityUnit.Items.AddRange(new object[] {
            "W",
            "erg/s",
            "ft-lbf/s",
            "Btu/h",
            "hp",
            "ton",
            "kW"});
            this.comboBoxRatedCapacityUnit.Location = new System.Drawing.Point(272, 224);
            this.comboBoxRatedCapacityUnit.Name = "comboBoxRatedCapacityUnit";
            this.comboBoxRatedCapacityUnit.Size = new System.Drawing.Size(51, 21);
            this.comboBoxRatedCapacityUnit.TabIndex = 22;
            this.comboBoxRatedCapacityUnit.SelectedIndexChanged += new System.EventHandler(this.comboBoxRatedCapacityUnit_SelectedIndexChanged);
            // 
            // textBoxRatedCapacity
            // 
            this.textBoxRatedCapacity.Location = new System.Drawing.Point(165, 225);
            this.textBoxRatedCapacity.Name = "textBoxRatedCapacity";
            this.textBoxRatedCapacity.Size = new System.Drawing.Size(100, 20);
            this.textBoxRatedCapacity.TabIndex = 21;
            // 
            // textBoxChillerWaterDeltaT
            // 
            this.textBoxChillerWaterDeltaT.Location = new System.Drawing.Point(165, 190);
            this.textBoxChillerWaterDeltaT.Name = "textBoxChillerWaterDeltaT";
            this.textBoxChillerWaterDeltaT.Size = new System.Drawing.Size(100, 20);
            this.textBoxChillerWaterDeltaT.TabIndex = 18;
            // 
            // textBoxCondensorWaterSupplyTemp
            // 
            this.textBoxCondensorWaterSupplyTemp.Location = new System.Drawing.Point(165, 154);
            this.textBoxCondensorWaterSupplyTemp.Name = "textBoxCondensorWaterSupplyTemp";
            this.textBoxCondensorWaterSupplyTemp.Size = new System.Drawing.Size(100, 20);
            this.textBoxCondensorWaterSupplyTemp.TabIndex = 15;
            // 
            // textBoxEnteringWaterTemperature
            // 
            this.textBoxEnteringWaterTemperature.Location = new System.Drawing.Point(165, 116);
            this.textBoxEnteringWaterTemperature.Name = "textBoxEnteringWaterTemperature";
            this.textBoxEnteringWaterTemperature.Size = new System.Drawing.Size(100, 20);
            this.textBoxEnteringWaterTemperature.TabIndex = 12;
            // 
            // labelRatedCapacity
            // 
            this.labelRatedCapacity.AutoSize = true;
            this.labelRatedCapacity.Location = new System.Drawing.Point(6, 232);
            this.labelRatedCapacity.Name = "labelRatedCapacity";
            this.labelRatedCapacity.Size = new System.Drawing.Size(83, 13);
            this.labelRatedCapacity.TabIndex = 20;
            this.labelRatedCapacity.Text = "Rated Capacity:";
            // 
            // comboBoxChillerWaterDeltaT
            // 
            this.comboBoxChillerWaterDeltaT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxChillerWaterDeltaT.FormattingEnabled = true;
            this.comboBoxChillerWaterDeltaT.Items.AddRange(new object[] {
            "K",
            "R",
            "F",
            "C"});
            this.comboBoxChillerWaterDeltaT.Location = new System.Drawing.Point(272, 189);
            this.comboBoxChillerWaterDeltaT.Name = "comboBoxChillerWaterDeltaT";
            this.comboBoxChillerWaterDeltaT.Size = new System.Drawing.Size(51, 21);
            this.comboBoxChillerWaterDeltaT.TabIndex = 19;
            this.comboBoxChillerWaterDeltaT.SelectedIndexChanged += new System.EventHandler(this.comboBoxChillerWaterDeltaT_SelectedIndexChanged);
            // 
            // labelChillerWaterDeltaT
            // 
            this.labelChillerWaterDeltaT.AutoSize = true;
            this.labelChillerWaterDeltaT.Location = new System.Drawing.Point(9, 197);
            this.labelChillerWaterDeltaT.Name = "labelChillerWaterDeltaT";
            this.labelChillerWaterDeltaT.Size = new System.Drawing.Size(108, 13);
            this.labelChillerWaterDeltaT.TabIndex = 17;
            this.labelChillerWaterDeltaT.Text = "Chiller Water Delta T:";
            // 
            // comboBoxCondensorWaterSupplyTempUnit
            // 
            this.comboBoxCondensorWaterSupplyTempUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxCondensorWaterSupplyTempUnit.FormattingEnabled = true;
            this.comboBoxCondensorWaterSupplyTempUnit.Items.AddRange(new object[] {
            "K",
            "R",
            "F",
            "C"});
            this.comboBoxCondensorWaterSupplyTempUnit.Location = new System.Drawing.Point(272, 154);
            this.comboBoxCondensorWaterSupplyTempUnit.Name = "comboBoxCondensorWaterSupplyTempUnit";
            this.comboBoxCondensorWaterSupplyTempUnit.Size = new System.Drawing.Size(51, 21);
            this.comboBoxCondensorWaterSupplyTempUnit.TabIndex = 16;
            this.comboBoxCondensorWaterSupplyTempUnit.SelectedIndexChanged += new System.EventHandler(this.comboBoxCondensorWaterSupplyTempUnit_SelectedIndexChanged);
            // 
            // labelCondensorWaterSupplyTemp
            // 
            this.labelCondensorWaterSupplyTemp.AutoSize = true;
            this.labelCondensorWaterSupplyTemp.Location = new System.Drawing.Point(9, 154);
            this.labelCondensorWaterSupplyTemp.Name = "labelCondensorWaterSupplyTemp";
            this.labelCondensorWaterSupplyTemp.Size = new System.Drawing.Size(128, 26);
            this.labelCondensorWaterSupplyTemp.TabIndex = 14;
            this.labelCondensorWaterSupplyTemp.Text = "Condensor Water Supply \r\nTemperature:";
            // 
            // comboBoxWaterTemperatureUnit
            // 
            this.comboBoxWaterTemperatureUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxWaterTemperatureUnit.FormattingEnabled = true;
            this.comboBoxWaterTemperatureUnit.Items.AddRange(new object[] {
            "K",
            "R",
            "F",
            "C"});
            this.comboBoxWaterTemperatureUnit.Location = new System.Drawing.Point(272, 114);
            this.comboBoxWaterTemperatureUnit.Name = "comboBoxWaterTemperatureUnit";
            this.comboBoxWaterTemperatureUnit.Size = new System.Drawing.Size(51, 21);
            this.comboBoxWaterTemperatureUnit.TabIndex = 13;
            this.comboBoxWaterTemperatureUnit.SelectedIndexChanged += new System.EventHandler(this.comboBoxWaterTemperatureUnit_SelectedIndexChanged);
            // 
            // comboBoxChillerWaterResetType
            // 
            this.comboBoxChillerWaterResetType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxChillerWaterResetType.FormattingEnabled = true;
            this.comboBoxChillerWaterResetType.Items.AddRange(new object[] {
            "Fixed",
            "Based on DBT"});
            this.comboBoxChillerWaterResetType.Location = new System.Drawing.Point(165, 79);
            this.comboBoxChillerWaterResetType.Name = "comboBoxChillerWaterResetType";
            this.comboBoxChillerWaterResetType.Size = new System.Drawing.Size(158, 21);
            this.comboBoxChillerWaterResetType.TabIndex = 8;
            this.comboBoxChillerWaterResetType.SelectedIndexChanged += new System.EventHandler(this.comboBoxChillerWaterResetType_SelectedIndexChanged);
            // 
            // labelEnteringWaterTemperature
            // 
            this.labelEnteringWaterTemperature.AutoSize = true;
            this.labelEnteringWaterTemperature.Location = new System.Drawing.Point(9, 123);
            this.labelEnteringWaterTemperature.Name = "labelEnteringWaterTemperature";
            this.labelEnteringWaterTemperature.Size = new System.Drawing.Size(144, 13);
            this.labelEnteringWaterTemperature.TabIndex = 11;
            this.labelEnteringWaterTemperature.Text = "Entering Water Temperature:";
            // 
            // labelChillerWaterResetType
            // 
            this.labelChillerWaterResetType.AutoSize = true;
            this.labelChillerWaterResetType.Location = new System.Drawing.Point(6, 87);
            this.labelChillerWaterResetType.Name = "labelChillerWaterResetType";
            this.labelChillerWaterResetType.Size = new System.Drawing.Size(128, 13);
            this.labelChillerWaterResetType.TabIndex = 7;
            this.labelChillerWaterResetType.Text = "Chiller Water Reset Type:";
            // 
            // comboBoxCondensorType
            // 
            this.comboBoxCondensorType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxCondensorType.FormattingEnabled = true;
            this.comboBoxCondensorType.Items.AddRange(new object[] {
            "Air Cooled",
            "Water Cooled"});
            this.comboBoxCondensorType.Location = new System.Drawing.Point(165, 42);
            this.comboBoxCondensorType.Name = "comboBoxCondensorType";
            this.comboBoxCondensorType.Size = new System.Drawing.Size(158, 21);
            this.comboBoxCondensorType.TabIndex = 6;
            this.comboBoxCondensorType.SelectedIndexChanged += new System.EventHandler(this.comboBoxCondensorType_SelectedIndexChanged);
            // 
            // labelCondensorType
            // 
            this.labelCondensorType.AutoSize = true;
            this.labelCondensorType.Location = new System.Drawing.Point(9, 50);
            this.labelCondensorType.Name = "labelCondensorType";
            this.labelCondensorType.Size = new System.Drawing.Size(88, 13);
            this.labelCondensorType.TabIndex = 5;
            this.labelCondensorType.Text = "Condensor Type:";
            // 
            // comboBoxChillerType
            // 
            this.comboBoxChillerType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxChillerType.FormattingEnabled = true;
            this.comboBoxChillerType.Items.AddRange(new object[] {
            "Reciprocating",
            "Screw",
            "Scroll",
            "Centrifugal"});
            this.comboBoxChillerType.Location = new System.Drawing.Point(165, 7);
            this.comboBoxChillerType.Name = "comboBoxChillerType";
            this.comboBoxChillerType.Size = new System.Drawing.Size(158, 21);
            this.comboBoxChillerType.TabIndex = 4;
            this.comboBoxChillerType.SelectedIndexChanged += new System.EventHandler(this.comboBoxChillerType_SelectedIndexChanged);
            // 
            // labelChillerType
            // 
            this.labelChillerType.AutoSize = true;
            this.labelChillerType.Location = new System.Drawing.Point(9, 15);
            this.labelChillerType.Name = "labelChillerType";
            this.labelChillerType.Size = new System.Drawing.Size(65, 13);
            this.labelChillerType.TabIndex = 3;
            this.labelChillerType.Text = "Chiller Type:";
            // 
            // tabControlChiller
            // 
            this.tabControlChiller.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tabControlChiller.Controls.Add(this.tabPageThermal);
            this.tabControlChiller.Location = new System.Drawing.Point(-1, 46);
            this.tabControlChiller.Name = "tabControlChiller";
            this.tabControlChiller.SelectedIndex = 0;
            this.tabControlChiller.Size = new System.Drawing.Size(340, 405);
            this.tabControlChiller.TabIndex = 0;
            // 
            // ChillerEditorView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(339, 493);
            this.ControlBox = false;
            this.Controls.Add(this.groupBoxButton);
            this.Controls.Add(this.groupBoxChiller);
            this.Controls.Add(this.tabControlChiller);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.Name = "ChillerEditorView";
            this.Text = "Chiller Editor";
            this.groupBoxChiller.ResumeLayout(false);
            this.groupBoxChiller.PerformLayout();
            this.groupBoxButton.ResumeLayout(false);
            this.tabPageThermal.ResumeLayout(false);
            this.tabPageThermal.PerformLayout();
            this.groupBoxChillerStatus.ResumeLayout(false);
            this.groupBoxChillerStatus.PerformLayout();
            this.tabControlChiller.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
