/*
 * A modal dialog that edits a room's tile leakage, either as a percent of total flowrate or as a
 * volumetric flowrate per area with a unit. The constructor picks the starting mode from the
 * context's Room. An "UpdateAndShowDialog" command fills the boxes and opens the dialog, and a
 * "ReloadData" command resets the volumetric box and its limit. While the dialog is open, each
 * value or unit edit sends an update command back through FireViewPropertyChanged. Apply sends
 * both values with their mode flags as "ApplyData" and then closes the dialog.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Comms;

namespace Welvoro.CoolSim.Forms.Views
{
    public class TileLeakageView : ViewBase
    {
        /// <summary>
        /// The context's "Room" item must be a Room, because any other type fails the cast. The
        /// controls must exist before the mode is chosen, so InitializeComponent runs first.
        /// </summary>
        public TileLeakageView(ICommContext context)
            : base(context)
        {
            InitializeComponent();
            Room room = (Room) context.GetDataItem("Room");
            // Percent mode wins when both values are positive. For example, 10% and 0.5 per area
            // opens in percent mode.
            if (room.PercentOfTotalFlowrate.Value > 0)
            {
                percentOfTotalFlowrateRadioButton.Checked = true;
                percentTotalFlowrateNumericUpDown.Enabled = true;
                volumetricFlowrateAreaNumericUpDown.Enabled = false;
            }
            else if (room.VolumetricFlowratePerArea.Value > 0)
            {
                volumetricFlowratePerAreaRadioButton.Checked = true;
                volumetricFlowrateAreaNumericUpDown.Enabled = true;
                percentTotalFlowrateNumericUpDown.Enabled = false;
            }
            else
            {
                // Neither mode is selected here, so both boxes stay disabled until the user picks
                // a radio button.
                percentOfTotalFlowrateRadioButton.Checked = false;
                percentTotalFlowrateNumericUpDown.Enabled = false;
                volumetricFlowrateAreaNumericUpDown.Enabled = false;
            }
        }

        #region Handle methods

        /// <summary>
        /// Handles the command events from the TileLeakageController.
        /// </summary>
        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            // Any exception, including the rewrapped "Invalid Input Data" one, is added to the
            // application's "Messages" library and is not rethrown to the sender.
            try
            {
                // Command names other than these two are ignored.
                switch (args.CommandName)
                {
                    case "UpdateAndShowDialog":
                        updateAndShowDialog(args.Data);
                        break;

                    case "ReloadData":
                        reloadData(args.Data);
                        break;
                }
            }
            catch (Exception ex)
            {
                ((MessageLibrary)((CoolSimApplication)args.Context.CurrentApplication)["Messages"]).AddException(ex, args.Context);
            }
        }

        /// <summary>
        /// Updates the PercentOfTotalFlowrate and VolumetricFlowratePerArea fields with data. Shows the dialog.
        /// </summary>
        private void updateAndShowDialog(Dictionary<string, object> data)
        {     
            try
            {
                // All three keys are required, with the values boxed exactly as double and string.
                // A boxed int or decimal fails the check, and then nothing is loaded and the
                // dialog is not shown.
                if (data.ContainsKey("PercentOfTotalFlowrate") && data["PercentOfTotalFlowrate"] is double 
                    && data.ContainsKey("VolumetricFlowratePerArea") && data["VolumetricFlowratePerArea"] is double
                    && data.ContainsKey("Unit") && data["Unit"] is string)
                {
                    double percentOfTotalFlowrate = 0;
                    double volumericFlowratePerArea = 0;
                    if (data["PercentOfTotalFlowrate"] is double) percentOfTotalFlowrate = (double) data["PercentOfTotalFlowrate"];
                    if (data["VolumetricFlowratePerArea"] is double) volumericFlowratePerArea = (double) data["VolumetricFlowratePerArea"];
                    // NumericUpDown.Value throws ArgumentOutOfRangeException outside
                    // Minimum..Maximum. For the percent box that is 0..100 by default, and for the
                    // volumetric box it is 0..1000 m3/s, so a negative input ends up as "Invalid Input
                    // Data". Setting Value also raises ValueChanged, so the controller gets update
                    // commands while loading. A loaded percent between 30 and 100 is reset to 0
                    // with a warning.
                    percentTotalFlowrateNumericUpDown.Value = Convert.ToDecimal(percentOfTotalFlowrate);
                    volumetricFlowrateAreaNumericUpDown.Value = Convert.ToDecimal(volumericFlowratePerArea);
                    string unit = data["Unit"] as string;
                    // This runs after the values are loaded. Changing SelectedIndex raises
                    // SelectedIndexChanged, which sends "UpdateUnit".
                    setUnit(unit);
                    // This blocks until Apply or Cancel closes the form.
                    ShowDialog();
                }
            }
            catch (Exception ex)
            {
                // The original message is kept after the prefix, and HandleCommandEvent reports
                // the new exception.
                throw new Exception("Invalid Input Data.\n" + ex.Message);
            }
        }

        /// <summary>
        /// Reload data, called when update is needed from the Controller.
        /// </summary>
        private void reloadData(Dictionary<string, object> data)
        {
            // Without this key the call does nothing.
            if (data.ContainsKey("VolumetricFlowratePerArea"))
            {
                // The value converted into the unit chosen, within the box's 1000 m3/s in that unit.
                volumetricFlowrateAreaNumericUpDown.Maximum = Convert.ToDecimal(Welvoro.Comm.Singletons.UnitsManager.Instance.ConvertDouble(1000, "VolumeFlowRate", "m3/s", unitComboBox.Text));
                // Maximum is set first so that a value up to the converted limit is accepted. A
                // larger value throws, and HandleCommandEvent reports it. Setting Value also sends
                // "UpdateVolumetricFlowratePerArea".
                volumetricFlowrateAreaNumericUpDown.Value = Convert.ToDecimal(data["VolumetricFlowratePerArea"]);
            }
        }

        private void setUnit(string unit)
        {
            // The indexes follow the combo box's item order. Any unit other than "cfm" or "m3/s"
            // falls back to cfm.
            switch (unit)
            {
                case "cfm":
                    unitComboBox.SelectedIndex = 0;
                    break;
                case "m3/s":
                    unitComboBox.SelectedIndex = 1;
                    break;
                default:
                    unitComboBox.SelectedIndex = 0;
                    break;
               
            }
        }

        #endregion

        #region Event handler methods

        private void buttonApply_Click(object sender, EventArgs e)
        {
            bool percentOfTotalFlowrateFlag = percentOfTotalFlowrateRadioButton.Checked;
            bool volumetricFlowratePerAreaFlag = volumetricFlowratePerAreaRadioButton.Checked;      
            // NumericUpDown.Value is decimal, so both values are sent as decimals. Both are sent
            // whichever mode is checked, and the two flags tell the receiver which one applies.
            Dictionary<string, object> percentOfTotalFlowrate = new Dictionary<string,object>()
			{
                {"PercentOfTotalFlowrate", (object) percentTotalFlowrateNumericUpDown.Value},
                {"VolumetricFlowratePerArea",volumetricFlowrateAreaNumericUpDown.Value},
                {"PercentOfTotalFlowrateFlag",percentOfTotalFlowrateFlag},
                {"VolumetricFlowratePerAreaFlag",volumetricFlowratePerAreaFlag}
			};
            CommandEventArgs eventArgs = this.CreateCommandEventArgs("ApplyData", percentOfTotalFlowrate);
            this.FireViewPropertyChanged(this, eventArgs);
            // Closed only once the values are sent: closing detaches the controller (at once
            // under Mono), after which nothing reaches the model.
            Close();
        }

        private void buttonCancel_Click(object sender, EventArgs e)
        {
           
            // No "ApplyData" is sent. Update commands already sent by the ValueChanged handlers
            // are not undone here.
            DialogResult = DialogResult.Cancel;
            Close();
        }

        private void percentTotalFlowrateNumericUpDown_ValueChanged(object sender, EventArgs e)
        {
            // Up to 30 is kept. For example, 45 becomes 0 and shows a warning. The reset raises
            // ValueChanged again with 0, so the controller gets "UpdatePercentTotalFlowrate"
            // twice.
            if(percentTotalFlowrateNumericUpDown.Value>30)
            {
                percentTotalFlowrateNumericUpDown.Value = 0;
                DaylightMessageBox.Show("Tile leakage can't be more than 30%." + "\n" + "Enter a leakage flow rate of 30% or less.", "Tile Leakage", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            // The command carries an empty dictionary and no value.
            CommandEventArgs eventArgs = this.CreateCommandEventArgs("UpdatePercentTotalFlowrate", new Dictionary<string, object>());
            this.FireViewPropertyChanged(this, eventArgs);

        }

        private void volumetricFlowrateAreaNumericUpDown_ValueChanged(object sender, EventArgs e)
        {
            // The value is sent as a decimal in the unit shown in the combo box.
            CommandEventArgs eventArgs = this.CreateCommandEventArgs("UpdateVolumetricFlowratePerArea", new Dictionary<string, object>()
			{
                {"VolumetricFlowratePerArea",volumetricFlowrateAreaNumericUpDown.Value}
			});
            this.FireViewPropertyChanged(this, eventArgs);
        }

        private void percentOfTotalFlowrateRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            // Both radio buttons sit in the same group box, so checking one unchecks the other.
            // Both handlers then run, and only one box ends up enabled.
            if (percentOfTotalFlowrateRadioButton.Checked)
            {
                percentTotalFlowrateNumericUpDown.Enabled = true;
            }
            else
            {
                percentTotalFlowrateNumericUpDown.Enabled = false;
            }
        }

        private void volumetricFlowratePerAreaRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            if (volumetricFlowratePerAreaRadioButton.Checked)
            {
                volumetricFlowrateAreaNumericUpDown.Enabled = true;
            }
            else
            {
                volumetricFlowrateAreaNumericUpDown.Enabled = false;
            }
        }

        private void unitComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            // With DropDownList style, Text is the selected item, "cfm" or "m3/s".
            CommandEventArgs eventArgs = this.CreateCommandEventArgs("UpdateUnit", new Dictionary<string, object>()
			{
                {"Unit",unitComboBox.Text}
			});
            this.FireViewPropertyChanged(this, eventArgs);
        }

        #endregion

        #region Dispose method

        protected override void Dispose(bool disposing)
        {
            // components is not assigned in InitializeComponent, so this branch is skipped and
            // only the base disposal runs.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion

        #region Windows Form Designer generated code

        private IContainer components;
        private GroupBox tileLeakageGroupBox;
        /// <summary>
        /// It has two decimal places and a designer Maximum of 1000, which reloadData replaces with
        /// the converted limit.
        /// </summary>
        private NumericUpDown volumetricFlowrateAreaNumericUpDown;
        /// <summary>
        /// It keeps the default range of 0 to 100 and zero decimal places. Its ValueChanged handler
        /// caps the value at 30.
        /// </summary>
        private NumericUpDown percentTotalFlowrateNumericUpDown;
        /// <summary>
        /// setUnit relies on this item order: "cfm" at index 0 and "m3/s" at index 1.
        /// </summary>
        private ComboBox unitComboBox;
        private Button buttonApply;
        private Button buttonCancel;
        private RadioButton volumetricFlowratePerAreaRadioButton;
        private RadioButton percentOfTotalFlowrateRadioButton;

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            tileLeakageGroupBox = new GroupBox();
            unitComboBox = new ComboBox();
            volumetricFlowrateAreaNumericUpDown = new NumericUpDown();
            percentTotalFlowrateNumericUpDown = new NumericUpDown();
            buttonApply = new Button();
            buttonCancel = new Button();
            percentOfTotalFlowrateRadioButton = new RadioButton();
            volumetricFlowratePerAreaRadioButton = new RadioButton();
            tileLeakageGroupBox.SuspendLayout();
            ((ISupportInitialize)volumetricFlowrateAreaNumericUpDown).BeginInit();
            ((ISupportInitialize)percentTotalFlowrateNumericUpDown).BeginInit();
            SuspendLayout();
            // 
            // tileLeakageGroupBox
            // 
            tileLeakageGroupBox.Controls.Add(volumetricFlowratePerAreaRadioButton);
            tileLeakageGroupBox.Controls.Add(percentOfTotalFlowrateRadioButton);
            tileLeakageGroupBox.Controls.Add(unitComboBox);
            tileLeakageGroupBox.Controls.Add(volumetricFlowrateAreaNumericUpDown);
            tileLeakageGroupBox.Controls.Add(percentTotalFlowrateNumericUpDown);
            tileLeakageGroupBox.Location = new Point(4, -1);
            tileLeakageGroupBox.Name = "tileLeakageGroupBox";
            tileLeakageGroupBox.Size = new Size(344, 72);
            tileLeakageGroupBox.TabIndex = 0;
            tileLeakageGroupBox.TabStop = false;
            // 
            // unitComboBox
            // 
            unitComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            unitComboBox.FormattingEnabled = true;
            unitComboBox.Items.AddRange(new object[] { "cfm", "m3/s" });
            unitComboBox.Location = new Point(277, 43);
            unitComboBox.Name = "unitComboBox";
            unitComboBox.Size = new Size(59, 21);
            unitComboBox.TabIndex = 4;
            unitComboBox.SelectedIndexChanged += unitComboBox_SelectedIndexChanged;
            // 
            // volumetricFlowrateAreaNumericUpDown
            // 
            volumetricFlowrateAreaNumericUpDown.DecimalPlaces = 2;
            volumetricFlowrateAreaNumericUpDown.Location = new Point(189, 44);
            volumetricFlowrateAreaNumericUpDown.Maximum = new decimal(new int[] { 1000, 0, 0, 0 });
            volumetricFlowrateAreaNumericUpDown.Name = "volumetricFlowrateAreaNumericUpDown";
            volumetricFlowrateAreaNumericUpDown.Size = new Size(81, 20);
            volumetricFlowrateAreaNumericUpDown.TabIndex = 3;
            volumetricFlowrateAreaNumericUpDown.ValueChanged += volumetricFlowrateAreaNumericUpDown_ValueChanged;
            // 
            // percentTotalFlowrateNumericUpDown
            // 
            percentTotalFlowrateNumericUpDown.Location = new Point(189, 14);
            percentTotalFlowrateNumericUpDown.Name = "percentTotalFlowrateNumericUpDown";
            percentTotalFlowrateNumericUpDown.Size = new Size(147, 20);
            percentTotalFlowrateNumericUpDown.TabIndex = 2;
            percentTotalFlowrateNumericUpDown.ValueChanged += percentTotalFlowrateNumericUpDown_ValueChanged;
            // 
            // buttonApply
            // 
            buttonApply.Location = new Point(193, 77);
            buttonApply.Name = "buttonApply";
            buttonApply.Size = new Size(75, 23);
            buttonApply.TabIndex = 1;
            buttonApply.Text = "Apply";
            buttonApply.UseVisualStyleBackColor = true;
            buttonApply.Click += buttonApply_Click;
            // 
            // buttonCancel
            // 
            buttonCancel.Location = new Point(273, 77);
            buttonCancel.Name = "buttonCancel";
            buttonCancel.Size = new Size(75, 23);
            buttonCancel.TabIndex = 2;
            buttonCancel.Text = "Cancel";
            buttonCancel.UseVisualStyleBackColor = true;
            buttonCancel.Click += buttonCancel_Click;
            // 
            // percentOfTotalFlowrateRadioButton
            // 
            percentOfTotalFlowrateRadioButton.AutoSize = true;
            percentOfTotalFlowrateRadioButton.Location = new Point(7, 14);
            percentOfTotalFlowrateRadioButton.Name = "percentOfTotalFlowrateRadioButton";
            percentOfTotalFlowrateRadioButton.Size = new Size(161, 17);
            percentOfTotalFlowrateRadioButton.TabIndex = 5;
            percentOfTotalFlowrateRadioButton.TabStop = true;
            percentOfTotalFlowrateRadioButton.Text = "Percent of Total Flowrate (%)";
            percentOfTotalFlowrateRadioButton.UseVisualStyleBackColor = true;
            percentOfTotalFlowrateRadioButton.CheckedChanged += percentOfTotalFlowrateRadioButton_CheckedChanged;
            // 
            // volumetricFlowratePerAreaRadioButton
            // 
            // Its own size: Mono's autosize spread it over the box beside it.
            volumetricFlowratePerAreaRadioButton.AutoSize = false;
            volumetricFlowratePerAreaRadioButton.Location = new Point(7, 43);
            volumetricFlowratePerAreaRadioButton.Name = "volumetricFlowratePerAreaRadioButton";
            volumetricFlowratePerAreaRadioButton.Size = new Size(160, 17);
            volumetricFlowratePerAreaRadioButton.TabIndex = 6;
            volumetricFlowratePerAreaRadioButton.TabStop = true;
            volumetricFlowratePerAreaRadioButton.Text = "Volumetric Flowrate per Area";
            volumetricFlowratePerAreaRadioButton.UseVisualStyleBackColor = true;
            volumetricFlowratePerAreaRadioButton.CheckedChanged += volumetricFlowratePerAreaRadioButton_CheckedChanged;
            // 
            // TileLeakageView
            // 
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(352, 104);
            Controls.Add(buttonCancel);
            Controls.Add(buttonApply);
            Controls.Add(tileLeakageGroupBox);
            Name = "TileLeakageView";
            Text = "Tile Leakage";
            tileLeakageGroupBox.ResumeLayout(false);
            tileLeakageGroupBox.PerformLayout();
            ((ISupportInitialize)volumetricFlowrateAreaNumericUpDown).EndInit();
            ((ISupportInitialize)percentTotalFlowrateNumericUpDown).EndInit();
            ResumeLayout(false);

        }

        #endregion

    }
}
