/*
 * Edits the wind settings of a model in a modal dialog. The model sends values through
 * HandleCommandEvent, and show writes each one into its box and records it in m_shown. When a box
 * loses focus, valueBox_Validating parses it and skips it if it still equals its m_shown entry;
 * otherwise it fires an Update command. A unit change fires a unit command, and the model answers
 * with a Reload command carrying the converted number. m_loading mutes fire while model values are
 * being written, so filling the controls sends nothing back.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.CoolSim.Forms.Controllers;

namespace Welvoro.CoolSim.Forms.Views
{
    /// <summary>
    /// The wind around the building for an external flow simulation: velocity, air temperature and
    /// pressure, each in a unit of its own, and the flow direction with the north offset. Each value
    /// is sent to the model when its box is left (Update*); a unit change comes back converted
    /// (Reload*Unit).
    /// </summary>
    public class ExternalFlowSettingView : ViewBase
    {
        /// <summary>
        /// True while HandleCommandEvent writes model values into the controls. fire drops every
        /// command meanwhile, so setting a unit combo's Text, which raises SelectedIndexChanged,
        /// does not send the unit straight back.
        /// </summary>
        private bool m_loading;
        // The value each box last showed or sent, so leaving an unchanged box sends nothing.
        private readonly Dictionary<TextBox, double> m_shown = new Dictionary<TextBox, double>();
        private TableLayoutPanel table;
        private TextBox velocityTextBox, temperatureTextBox, pressureTextBox, directionTextBox, northTextBox;
        private ComboBox velocityUnitComboBox, temperatureUnitComboBox, pressureUnitComboBox;

        public ExternalFlowSettingView(ICommContext context)
            : base(context)
        {
            InitializeComponent();
        }

        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            Dictionary<string, object> data = args.Data;
            m_loading = true;
            try
            {
                switch (args.CommandName)
                {
                    case "UpdateAndShowDialog":
                        show(velocityTextBox, data, "VelocityData");
                        show(temperatureTextBox, data, "AirTempData");
                        show(pressureTextBox, data, "PressureData");
                        // The model hands back the direction as stored, negated.
                        show(directionTextBox, data, "FlowDirection", -1);
                        show(northTextBox, data, "NorthOffsetDirection");
                        // The indexer throws on a missing key; the finally block still clears
                        // m_loading.
                        velocityUnitComboBox.Text = data["VelocityUnit"] as string;
                        temperatureUnitComboBox.Text = data["AirTempUnit"] as string;
                        pressureUnitComboBox.Text = data["PressureUnit"] as string;
                        // Cleared before ShowDialog, which blocks until the dialog closes; if it
                        // stayed true, fire would drop every edit made in the dialog.
                        m_loading = false;
                        ShowDialog();
                        break;
                    case "ReloadVelocityUnit":
                        // The reloaded value is the box's number in the new unit. show also stores
                        // it in m_shown, so leaving the box afterwards sends nothing back.
                        show(velocityTextBox, data, "ReloadedVelocityValue");
                        break;
                    case "ReloadAirTempUnit":
                        show(temperatureTextBox, data, "ReloadedAirTempValue");
                        break;
                    case "ReloadPressureUnit":
                        show(pressureTextBox, data, "ReloadedPressureValue");
                        break;
                }
            }
            finally
            {
                m_loading = false;
            }
        }

        /// <summary>
        /// Writes only when the key is present and holds a boxed double; otherwise the box and
        /// m_shown stay as they were. The sign lets a caller negate the value: a stored 30 shows as
        /// -30 with sign -1.
        /// </summary>
        private void show(TextBox box, Dictionary<string, object> data, string key, double sign = 1)
        {
            if (data != null && data.ContainsKey(key) && data[key] is double)
            {
                m_shown[box] = sign * (double)data[key];
                box.Text = m_shown[box].ToString(CultureInfo.CurrentCulture);
            }
        }

        private void fire(string command, Dictionary<string, object> data)
        {
            if (!m_loading)
            {
                FireViewPropertyChanged(this, CreateCommandEventArgs(command, data));
            }
        }

        /// <summary>
        /// A value box refuses a text that is no number.
        /// </summary>
        private bool read(TextBox box, out double value)
        {
            // Parses in the current culture, the same culture show formats with, so a decimal
            // separator the view wrote reads back as one.
            if (double.TryParse(box.Text, NumberStyles.Float, CultureInfo.CurrentCulture, out value))
            {
                return true;
            }
            MessageBox.Show(this, "Please enter a number.", Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            return false;
        }

        private void valueBox_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            double value, north;
            TextBox box = (TextBox)sender;
            if (!read(box, out value))
            {
                // Cancelling Validating keeps focus in the box until it holds a number.
                e.Cancel = true;
                return;
            }
            // The comparison is exact: retyping 20 as 20.0 parses to 20 and sends nothing. The
            // variable north is only scratch space here.
            if (m_shown.TryGetValue(box, out north) && north == value)
            {
                return;
            }
            // Recorded before firing, so the same value is not sent twice.
            m_shown[box] = value;
            // Velocity, temperature and pressure each send their own value. Any other box is
            // direction or north offset, and both values go together, but only when both parse
            // with the default style in the current culture, so an empty partner box sends
            // nothing.
            if (box == velocityTextBox) fire("UpdateVelocity", new Dictionary<string, object>() { { "VelocityValue", value } });
            else if (box == temperatureTextBox) fire("UpdateTemperature", new Dictionary<string, object>() { { "TemperatureValue", value } });
            else if (box == pressureTextBox) fire("UpdatePressure", new Dictionary<string, object>() { { "PressureValue", value } });
            else if (double.TryParse(directionTextBox.Text, out value) && double.TryParse(northTextBox.Text, out north))
                fire("UpdateFlowDirection", new Dictionary<string, object>() { { "AirFlowdirectionValue", value }, { "NorthOffsetDirectionValue", north } });
        }

        private void unitComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Only the three unit rows have combos, so the last branch is the pressure combo; fire
            // drops these while loading.
            if (sender == velocityUnitComboBox) fire("UpdateVelocityUnit", new Dictionary<string, object>() { { "VelocityUnit", velocityUnitComboBox.Text } });
            else if (sender == temperatureUnitComboBox) fire("UpdateAirTempUnit", new Dictionary<string, object>() { { "AirTempUnit", temperatureUnitComboBox.Text } });
            else fire("UpdatePressureUnit", new Dictionary<string, object>() { { "PressureUnit", pressureUnitComboBox.Text } });
        }

        private void InitializeComponent()
        {
            table = new TableLayoutPanel() { Dock = DockStyle.Fill, ColumnCount = 3, Padding = new Padding(8), AutoSize = true };
            velocityTextBox = addRow("Velocity", new[] { "m/s", "ft/min", "ft/s", "mph", "kph" }, out velocityUnitComboBox);
            temperatureTextBox = addRow("Air temperature", new[] { "K", "C", "F", "R" }, out temperatureUnitComboBox);
            pressureTextBox = addRow("Pressure", new[] { "Pa", "mmHg", "in H2O", "lbf/in2", "lbf/ft2" }, out pressureUnitComboBox);
            ComboBox none;
            directionTextBox = addRow("Flow direction (°)", null, out none);
            northTextBox = addRow("North offset (°)", null, out none);
            Button okButton = new Button() { Text = "OK", DialogResult = DialogResult.OK, Anchor = AnchorStyles.Right };
            table.Controls.Add(okButton, 2, table.RowCount);
            Controls.Add(table);
            AcceptButton = okButton;
            ClientSize = new Size(340, 200);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            Name = "ExternalFlowSettingView";
            Text = "External Flow Settings";
        }

        private TextBox addRow(string label, string[] units, out ComboBox unitBox)
        {
            // RowCount++ hands back the old count as this row's index: the first call fills row 0
            // and leaves RowCount at 1, so after five rows the OK button goes to row 5.
            int row = table.RowCount++;
            TextBox box = new TextBox() { Width = 100 };
            box.Validating += new System.ComponentModel.CancelEventHandler(valueBox_Validating);
            table.Controls.Add(new Label() { Text = label, AutoSize = true, Anchor = AnchorStyles.Left }, 0, row);
            table.Controls.Add(box, 1, row);
            // Rows built without units (direction, north offset) get no combo and return null.
            unitBox = null;
            if (units != null)
            {
                unitBox = new ComboBox() { DropDownStyle = ComboBoxStyle.DropDownList, Width = 80 };
                unitBox.Items.AddRange(units);
                unitBox.SelectedIndexChanged += new EventHandler(unitComboBox_SelectedIndexChanged);
                table.Controls.Add(unitBox, 2, row);
            }
            return box;
        }
    }
}
