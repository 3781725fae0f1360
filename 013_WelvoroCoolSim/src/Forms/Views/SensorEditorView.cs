using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Forms.Controllers;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Forms.Views
{
    public partial class SensorEditorView : ViewBase
    {
        #region --- Private field ---

        private bool firestartValuechanged = false;

        #endregion

        #region --- Constructors ---

        /// <summary>
        /// Constructor method
        /// </summary>
        /// <param name="context"></param>
        public SensorEditorView(ICommContext context) : base(context)
        {
            InitializeComponent();
        }

        #endregion

        #region --- overrides ---

        /// <summary>
        /// Handles command when the controller fires events.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            // Command names not listed here are ignored.
            switch (args.CommandName)
            {
                //Updatevalues and show dialog
                case "UpdateAndShowDialog":
                    updateAndShowDialog(args.Data);
                    break;
                //Load component values.
                case "ReloadData":
                    reloadData(args.Data);
                    break;

                //Invalid values
                case "InValid":
                    invalid();
                    break;
                case "Refresh":
                    refresh(args.Data);
                    break;
            }
        }

        #endregion

        #region Private method

        /// <summary>
        /// Updates values and show the dialog.
        /// </summary>
        /// <param name="data"></param>
        private void updateAndShowDialog(Dictionary<string, object> data)
        {
            // Clearing the flag first keeps the control updates below from sending
            // UpdateStartValues back to the controller while the dialog is being filled.
            firestartValuechanged = false;
            // All four entries must be present with these types; otherwise nothing is loaded and
            // the dialog is not shown.
            if (data.ContainsKey("SensorName") && data["SensorName"] is string &&
                data.ContainsKey("StartPosition") && data["StartPosition"] is TripletComm &&
                data.ContainsKey("Unit") && data["Unit"] is string &&
                data.ContainsKey("RangeValue") && data["RangeValue"] is CBTriple<double>)
            {
                // Detaching first means setting slider and number box values below does not start
                // the cross-updates between linked controls. Removing a handler that is not
                // attached is a no-op for .NET events.
                removeAllevents();
                CBTriple<double> rv = (CBTriple<double>)data["RangeValue"];
                // The range must be set before loadComponent, because a TrackBar throws
                // ArgumentOutOfRangeException when Value falls outside Minimum..Maximum.
                setRange(rv);
                textBoxSensorName.Text = data["SensorName"] as string;
                TripletComm val = data["StartPosition"] as TripletComm;
                loadComponent(val);
                String unit = data["Unit"] as string;
                // The unit combo handler is not detached, so changing the selection here raises
                // UpdateUnit.
                setUnit(unit);
                attachAllevents();
                firestartValuechanged = true;
                Show();
            }
        }

        /// <summary>
        /// Shows invalid message.
        /// </summary>
        private void invalid()
        {
            DaylightMessageBox.Show("Some values aren't valid.\n" +
                        "Check the entries, then try again.", "CoolSim",
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }

        /// <summary>
        /// Refreshes the values to GUI.
        /// </summary>
        /// <param name="data"></param>
        private void refresh(Dictionary<string, object> data)
        {
            if (data.ContainsKey("SensorName"))
            {
                // A value that is not a string leaves the text box empty.
                textBoxSensorName.Text = data["SensorName"] as string;
            }
        }

        /// <summary>
        /// Sets the range.
        /// </summary>
        /// <param name="range"></param>
        private void setRange(CBTriple<Double> range)
        {
            startXTrackBar.Minimum = 0;
            // Convert.ToInt32 rounds halves to even, so a range of 12.5 gives a maximum of 12 and
            // 13.5 gives 14.
            startXTrackBar.Maximum = Convert.ToInt32(range.First);

            startYTrackBar.Minimum = 0;
            startYTrackBar.Maximum = Convert.ToInt32(range.Second);

            startZTrackBar.Minimum = 0;
            startZTrackBar.Maximum = Convert.ToInt32(range.Third);
        }

        /// <summary>
        /// Loads the component from the command.
        /// </summary>
        /// <param name="data"></param>
        private void loadComponent(TripletComm data)
        {
            // NumericUpDown.Value throws ArgumentOutOfRangeException outside its Minimum..Maximum,
            // so each coordinate must fit the box limits.
            startXNumericUpDown.Value = decimal.Parse(data.X.Value.ToString());
            startYNumericUpDown.Value = decimal.Parse(data.Y.Value.ToString());
            startZNumericUpDown.Value = decimal.Parse(data.Z.Value.ToString());

            // The slider only holds whole numbers. For example, 12.34567 becomes 12.3457 and then
            // 12.
            startXTrackBar.Value = Convert.ToInt32(Math.Round(Convert.ToDecimal(data.X.Value), 4));
            startYTrackBar.Value = Convert.ToInt32(Math.Round(Convert.ToDecimal(data.Y.Value), 4));
            startZTrackBar.Value = Convert.ToInt32(Math.Round(Convert.ToDecimal(data.Z.Value), 4));
            // Decimal places are set after the values, from the same triplet.
            setPrecision(data);
        }

        /// <summary>
        /// Reloads the component values in to nodeds and the GUI component values.
        /// </summary>
        /// <param name="data"></param>
        private void reloadData(Dictionary<string, object> data)
        {
            firestartValuechanged = false;
            removeAllevents();
            // If StartPosition is missing, the handlers stay detached and the flag stays false
            // until the next successful load.
            if (data.ContainsKey("StartPosition") && data["StartPosition"] is TripletComm)
            {

                TripletComm val = data["StartPosition"] as TripletComm;
                // RangeValue is cast without a check, so it must be present as a CBTriple<double>
                // whenever StartPosition is.
                CBTriple<Double> rv = (CBTriple<Double>)data["RangeValue"];
                setRange(rv);
                loadComponent(val);
                attachAllevents();
                firestartValuechanged = true;
            }
        }

        /// <summary>
        /// Sets the Decimal places of the numeric updown based on the values.
        /// </summary>
        /// <param name="val"></param>
        private void setPrecision(TripletComm val)
        {
            // All three boxes share the largest number of decimals found among X, Y and Z. For
            // example, 1.5, 2.125 and 3 give 3 places.
            double x = val.X.Value;
            string stringValue = x.ToString(System.Globalization.CultureInfo.InvariantCulture);
            int numDecimals = 0;

            // The invariant culture guarantees '.' as the separator. A value printed in exponent
            // form, such as 1E-05, has no '.' and adds no places.
            if (stringValue.Contains('.'))
            {
                int currentVal = (x.ToString(System.Globalization.CultureInfo.InvariantCulture).Split('.')[1].Length);
                if (numDecimals < currentVal)
                    numDecimals = currentVal;

            }
            {
                double y = val.Y.Value;
                if (y.ToString(System.Globalization.CultureInfo.InvariantCulture).Contains('.'))
                {
                    int currentVal = (y.ToString(System.Globalization.CultureInfo.InvariantCulture).Split('.')[1].Length);
                    if (numDecimals < currentVal)
                        numDecimals = currentVal;
                }
            }
            {
                double z = val.Z.Value;
                if (z.ToString(System.Globalization.CultureInfo.InvariantCulture).Contains('.'))
                {
                    int currentVal = (z.ToString(System.Globalization.CultureInfo.InvariantCulture).Split('.')[1].Length);
                    if (numDecimals < currentVal)
                        numDecimals = currentVal;
                }
            }


            startXNumericUpDown.DecimalPlaces = numDecimals;
            startYNumericUpDown.DecimalPlaces = numDecimals;
            startZNumericUpDown.DecimalPlaces = numDecimals;
        }

        /// <summary>
        /// Sets the unit dropdown, using the unit string.
        /// </summary>
        /// <param name="unit"></param>
        private void setUnit(String unit)
        {
            // The indices follow the order of unitComboBox.Items. An unknown unit leaves the
            // current selection unchanged.
            switch (unit)
            {
                case "m":
                    unitComboBox.SelectedIndex = 0;
                    break;
                case "cm":
                    unitComboBox.SelectedIndex = 1;
                    break;
                case "mm":
                    unitComboBox.SelectedIndex = 2;
                    break;
                case "ft":
                    unitComboBox.SelectedIndex = 3;
                    break;
                case "in":
                    unitComboBox.SelectedIndex = 4;
                    break;
                case "U":
                    unitComboBox.SelectedIndex = 5;
                    break;
            }
        }

        /// <summary>
        /// Fires the update start values when any changes made in the start values.
        /// </summary>
        private void fireStartValueChanged()
        {
            // The flag is false while values are being loaded, so only user edits are reported.
            if (firestartValuechanged)
            {
                // The position is always read from the number boxes, not the sliders, because only
                // the boxes keep fractional values.
                TripletComm startPosition = new TripletComm(Convert.ToDouble(startXNumericUpDown.Value), Convert.ToDouble(startYNumericUpDown.Value), Convert.ToDouble(startZNumericUpDown.Value));
                Dictionary<String, Object> senddata = new Dictionary<string, object>
                {
                    { "StartPosition", startPosition}
                };
                CommandEventArgs arg = CreateCommandEventArgs("UpdateStartValues", senddata);
                FireViewPropertyChanged(this, arg);
            }

        }

        /// <summary>
        /// Applies the values in the GUi to component.
        /// </summary>
        private void applyButton_Click(System.Object sender, EventArgs e)
        {
            // The controller receives ApplyData before the dialog closes with OK.
            TripletComm startPosition = new TripletComm(Convert.ToDouble(startXNumericUpDown.Value), Convert.ToDouble(startYNumericUpDown.Value), Convert.ToDouble(startZNumericUpDown.Value));
            Dictionary<String, Object> data = new Dictionary<string, object>
            {
                { "StartPosition", startPosition}
            };
            CommandEventArgs arg = CreateCommandEventArgs("ApplyData", data);
            FireViewPropertyChanged(this, arg);

            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        /// <summary>
        /// Closes the dialog.
        /// </summary>
        private void cancelButton_Click(System.Object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        /// <summary>
        /// Fires changing unit event when the value change in the dropdown.
        /// </summary>
        private void unitComboBox_SelectedIndexChanged(System.Object sender, EventArgs e)
        {
            CommandEventArgs arg = CreateCommandEventArgs("UpdateUnit", new Dictionary<string, Object> 
                { 
                    {"Unit",unitComboBox.Text}
                });
            FireViewPropertyChanged(this, arg);

        }

        /// <summary>
        /// Fires start value changed  when the value change in the start x track bar.
        /// </summary>
        private void startXTrackBar_ValueChanged(System.Object sender, EventArgs e)
        {
            // Setting the number box raises its own handler, which sets the slider to the same
            // value. TrackBar raises no event for an unchanged value, so the loop stops after one
            // round.
            if (Convert.ToInt32(startXNumericUpDown.Value) != startXTrackBar.Value)
                startXNumericUpDown.Value = startXTrackBar.Value;
            fireStartValueChanged();
        }

        /// <summary>
        /// Fires start value changed  when the value change in the start x numeric updown.
        /// </summary>
        private void startXNumericUpDown_ValueChanged(System.Object sender, EventArgs e)
        {
            // Convert.ToInt32 rounds halves to even, so a box value of 4.5 moves the slider to 4.
            startXTrackBar.Value = Convert.ToInt32(startXNumericUpDown.Value);
            fireStartValueChanged();
        }

        /// <summary>
        /// Fires start value changed  when the value change in the start y track bar.
        /// </summary>
        private void startYTrackBar_ValueChanged(System.Object sender, EventArgs e)
        {
            if (Convert.ToInt32(startYNumericUpDown.Value) != startYTrackBar.Value)
                startYNumericUpDown.Value = startYTrackBar.Value;
            fireStartValueChanged();
        }

        /// <summary>
        /// Fires start value changed  when the value change in the start y numeric updown.
        /// </summary>
        private void startYNumericUpDown_ValueChanged(System.Object sender, EventArgs e)
        {
            startYTrackBar.Value = Convert.ToInt32(startYNumericUpDown.Value);
            fireStartValueChanged();
        }

        /// <summary>
        /// Fires start value changed  when the value change in the start z track bar.
        /// </summary>
        private void startZTrackBar_ValueChanged(System.Object sender, EventArgs e)
        {
            if (Convert.ToInt32(startZNumericUpDown.Value) != startZTrackBar.Value)
                startZNumericUpDown.Value = startZTrackBar.Value;
            fireStartValueChanged();
        }

        /// <summary>
        /// Fires start value changed  when the value change in the start z numeric updown.
        /// </summary>
        private void startZNumericUpDown_ValueChanged(System.Object sender, EventArgs e)
        {
            startZTrackBar.Value = Convert.ToInt32(startZNumericUpDown.Value);
            fireStartValueChanged();
        }


        /// <summary>
        /// Remove all the attached events
        /// </summary>
        public void removeAllevents()
        {
            // The designer attaches these same handlers, so this call also detaches the ones wired
            // in InitializeComponent.
            startXNumericUpDown.ValueChanged -= new EventHandler(startXNumericUpDown_ValueChanged);
            startYNumericUpDown.ValueChanged -= new EventHandler(startYNumericUpDown_ValueChanged);
            startZNumericUpDown.ValueChanged -= new EventHandler(startZNumericUpDown_ValueChanged);
            startXTrackBar.ValueChanged -= new EventHandler(startXTrackBar_ValueChanged);
            startZTrackBar.ValueChanged -= new EventHandler(startZTrackBar_ValueChanged);
            startYTrackBar.ValueChanged -= new EventHandler(startYTrackBar_ValueChanged);
        }

        /// <summary>
        /// Attach all the events
        /// </summary>
        public void attachAllevents()
        {
            // Attaching more than once would run each handler several times per change. Calls are
            // meant to be paired with removeAllevents.
            startXNumericUpDown.ValueChanged += new EventHandler(startXNumericUpDown_ValueChanged);
            startYNumericUpDown.ValueChanged += new EventHandler(startYNumericUpDown_ValueChanged);
            startZNumericUpDown.ValueChanged += new EventHandler(startZNumericUpDown_ValueChanged);

            startXTrackBar.ValueChanged += new EventHandler(startXTrackBar_ValueChanged);
            startZTrackBar.ValueChanged += new EventHandler(startZTrackBar_ValueChanged);
            startYTrackBar.ValueChanged += new EventHandler(startYTrackBar_ValueChanged);
        }



        /// <summary>
        /// Rename the sensor
        /// </summary>
        private void buttonRename_Click(System.Object sender, EventArgs e)
        {
            Dictionary<String, Object> data = new Dictionary<string, object>();
            // Spaces become underscores before the name is sent, so "Inlet Temp" is sent as
            // "Inlet_Temp". The box is updated to show the exact name sent.
            String sensorName = textBoxSensorName.Text.Replace(" ", "_");
            textBoxSensorName.Text = sensorName;
            data.Add("SensorName", sensorName);
            CommandEventArgs arg = CreateCommandEventArgs("UpdateName", data);
            FireViewPropertyChanged(this, arg);
        }

        /// <summary>
        /// Validates textboxes in the Sensor if empty or more than 20 chars and will get highlighted. 
        /// </summary>
        private void textBoxSensorName_Validating(System.Object sender, CancelEventArgs e)
        {
            if (sender is TextBoxBase)
            {
                // A valid name has 1 to 20 characters and is not whitespace only.
                if ((sender as TextBoxBase).TextLength > 20 || (sender as TextBoxBase).TextLength == 0 || (sender as TextBoxBase).Text.Trim().Length == 0)
                {
                    ((TextBoxBase)sender).BackColor = System.Drawing.Color.LightPink;
                    // Cancelling keeps focus in the text box until the name is valid.
                    e.Cancel = true;
                }
                else
                {
                    ((TextBoxBase)sender).BackColor = System.Drawing.Color.White;
                    return;
                }
            }
        }

        #endregion
    }
}
