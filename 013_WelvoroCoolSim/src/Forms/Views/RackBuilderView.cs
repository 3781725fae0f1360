/*
 * Edits the racks of one row in a modal dialog. A RackElevation draws and selects the devices of
 * the RackLayout the model supplies, and this view changes that same layout object directly. The
 * Add buttons place servers, blanks or gaps into the picked slots or selected rack, Set writes the
 * fields to the selection, and Remove deletes it. After each change, KeepTotals runs on the racks
 * involved and the elevation redraws. OK only fires Apply; the dialog closes when the model
 * answers Close, or shows the model's Refused message.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Windows.Forms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;

namespace Welvoro.CoolSim.Forms.Views
{
    /// <summary>
    /// The racks of a row side by side (<see cref="RackElevation"/>), slot by slot. Devices are
    /// added into the selected slots or rack, moved, resized and removed on the elevation; the
    /// fields beside it set the name and thermal values of the selected servers or rack. OK asks
    /// the model to write the row back ("Apply"), which it refuses while the row has a problem.
    /// </summary>
    public class RackBuilderView : ViewBase
    {
        private RackLayout m_layout;
        /// <summary>
        /// True while showSelection fills the fields; setButton_Click does nothing meanwhile.
        /// </summary>
        private bool m_loading;

        public RackBuilderView(ICommContext context)
            : base(context)
        {
            InitializeComponent();
            elevation.PlaceDevices = true;
            elevation.SelectionChanged += (s, e) => showSelection();
            // Once the elevation has changed the layout, an earlier refusal no longer applies, so
            // the status line is cleared and the fields are reread.
            elevation.LayoutChanged += (s, e) => { statusLabel.Text = ""; showSelection(); };
            elevation.Refused += (s, message) => statusLabel.Text = message;
            elevation.Activated += (s, e) => nameTextBox.Focus();
        }

        #region Handle methods

        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            Dictionary<string, object> data = args.Data;
            switch (args.CommandName)
            {
                case "UpdateAndShowDialog":
                    // The cast throws unless the data carries a RackLayout under Layout.
                    m_layout = (RackLayout)data["Layout"];
                    elevation.SetLayout(m_layout);
                    Text = "Rack Builder - " + data["RowName"];
                    showSelection();
                    ShowDialog();
                    break;
                case "Refused":
                    // The dialog stays open, so the row can be corrected and OK pressed again.
                    statusLabel.Text = data["Message"] as string;
                    MessageBox.Show(this, statusLabel.Text, "Rack Builder", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    break;
                case "Close":
                    // The model accepted the row; the dialog closes with OK.
                    DialogResult = DialogResult.OK;
                    Close();
                    break;
            }
        }

        #endregion

        #region Selection and fields

        /// <summary>
        /// Selected pairs each device with its rack; only the server devices are kept.
        /// </summary>
        private List<RackDevice> selectedServers => elevation.Selected.Where(s => s.Device.Kind == RackDeviceKind.Server).Select(s => s.Device).ToList();

        /// <summary>
        /// Shows the values of the one selected server, or of the selected rack.
        /// </summary>
        private void showSelection()
        {
            m_loading = true;
            List<RackDevice> servers = selectedServers;
            RackColumn rack = elevation.SelectedRack;
            // Picked slots show the values of their first rack, which a server added there takes.
            RackColumn slotsRack = elevation.Range?.Racks(m_layout).FirstOrDefault();
            // For example, two selected servers turn the name field off and empty it, show the
            // first server's thermal values and sum both airflows. A rack that holds servers keeps
            // the name field on but the thermal fields off, matching setButton_Click, which writes
            // rack values only to a rack without servers.
            bool editable = servers.Count > 0 || rack != null;
            nameTextBox.Enabled = servers.Count == 1 || (rack != null && servers.Count == 0);
            heatTextBox.Enabled = riseTextBox.Enabled = liquidTextBox.Enabled = servers.Count > 0 || (rack != null && !rack.HasServers) || slotsRack != null;
            // Set needs servers or a rack. Picked slots alone enable only the thermal fields,
            // which add reads for a new server.
            setButton.Enabled = editable;
            if (servers.Count > 0)
            {
                RackDevice first = servers[0];
                nameTextBox.Text = servers.Count == 1 ? first.Name : "";
                show(first.HeatLoad, first.TempRise, first.LiquidPercent, servers.Sum(d => d.Airflow));
            }
            else if (rack != null)
            {
                nameTextBox.Text = rack.Name;
                show(RackLayout.Heat(rack), rack.TempRise, RackLayout.LiquidPercent(rack), RackLayout.Airflow(rack));
            }
            else
            {
                if (slotsRack != null)
                    show(RackLayout.Heat(slotsRack), slotsRack.TempRise, RackLayout.LiquidPercent(slotsRack), 0);
                nameTextBox.Text = "";
                airflowValueLabel.Text = "";
            }
            m_loading = false;
        }

        private void show(double heat, double rise, double liquid, double airflow)
        {
            heatTextBox.Text = heat.ToString(CultureInfo.CurrentCulture);
            riseTextBox.Text = rise.ToString(CultureInfo.CurrentCulture);
            liquidTextBox.Text = liquid.ToString(CultureInfo.CurrentCulture);
            // Airflow is rounded to six decimals for display only.
            airflowValueLabel.Text = Math.Round(airflow, 6).ToString(CultureInfo.CurrentCulture) + " m3/s";
        }

        /// <summary>
        /// The heat load (0 or more), temperature rise (above 0) and liquid share (0 to 100) in the
        /// fields, or the message that refuses them.
        /// </summary>
        private string readThermal(out double heat, out double rise, out double liquid)
        {
            // Out parameters must be assigned on every path, so rise and liquid start at 0 for the
            // early returns.
            rise = liquid = 0;
            // Fields are checked in order and the first failure is returned: heat 500, rise 10 and
            // liquid 120 return the liquid message.
            if (!double.TryParse(heatTextBox.Text, NumberStyles.Float, CultureInfo.CurrentCulture, out heat) || heat < 0)
                return "The heat load must be a number of 0 or more.";
            if (!double.TryParse(riseTextBox.Text, NumberStyles.Float, CultureInfo.CurrentCulture, out rise) || rise <= 0)
                return "The temperature rise must be a number above 0.";
            if (!double.TryParse(liquidTextBox.Text, NumberStyles.Float, CultureInfo.CurrentCulture, out liquid) || liquid < 0 || liquid > 100)
                return "The heat removed by liquid must be a percentage from 0 to 100.";
            return "";
        }

        private void refuse(string problem)
        {
            statusLabel.Text = problem;
            MessageBox.Show(this, problem, "Rack Builder", MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }

        private void setButton_Click(object sender, EventArgs e)
        {
            if (m_loading || m_layout == null)
                return;
            List<(RackColumn Rack, RackDevice Device)> servers = elevation.Selected.Where(s => s.Device.Kind == RackDeviceKind.Server).ToList();
            RackColumn rack = elevation.SelectedRack;
            string name = nameTextBox.Text.Trim();
            double heat = 0, rise = 0, liquid = 0;
            // With the thermal fields off (a rack with servers and no servers picked), they are
            // not read; the zeros go unused below.
            string problem = heatTextBox.Enabled ? readThermal(out heat, out rise, out liquid) : "";
            // A name is checked only where one will be written: a single server, or a rack with no
            // servers selected. With several servers, names are left alone.
            if (problem.Length == 0 && servers.Count == 1)
                problem = RackLayout.CheckServerName(servers[0].Rack, name, servers[0].Device);
            else if (problem.Length == 0 && rack != null && servers.Count == 0)
                problem = m_layout.CheckRackName(name, rack);
            if (problem.Length != 0)
            {
                refuse(problem);
                return;
            }
            // Every selected server gets the same thermal values, and its rack's totals are kept
            // after each one.
            foreach ((RackColumn r, RackDevice device) in servers)
            {
                if (servers.Count == 1)
                    device.Name = name;
                m_layout.SetServerValues(device, heat, rise, liquid);
                RackLayout.KeepTotals(r);
            }
            if (rack != null && servers.Count == 0)
            {
                rack.Name = name;
                if (!rack.HasServers)
                    m_layout.SetRackValues(rack, heat, rise, liquid);
            }
            statusLabel.Text = "";
            // Redraws, then rereads the fields so they show what was stored.
            elevation.RefreshLayout();
            showSelection();
        }

        #endregion

        #region Adding and removing devices

        private void add(RackDeviceKind kind)
        {
            if (m_layout == null)
                return;
            List<RackColumn> racks;
            int bottom, height;
            RackRange range = elevation.Range;
            // Picked slots take precedence over a selected rack and fix both the racks and the
            // height; the height spinner is used only for a selected rack.
            if (range != null)
            {
                racks = range.Racks(m_layout);
                bottom = range.Bottom;
                height = range.Height;
            }
            else if (elevation.SelectedRack != null)
            {
                // The lowest free run of the rack that takes the height asked for.
                racks = new List<RackColumn>() { elevation.SelectedRack };
                height = (int)heightNumericUpDown.Value;
                var run = RackLayout.FreeRuns(elevation.SelectedRack).FirstOrDefault(r => r.Height >= height);
                // The default tuple, with Height 0, means no run was tall enough. For example,
                // runs of 1U and 3U with 2U asked for give the 3U run.
                if (run.Height == 0)
                {
                    refuse(elevation.SelectedRack.Name + " has no " + height + "U of free slots.");
                    return;
                }
                bottom = run.Bottom;
            }
            else
            {
                refuse("Select a rack, or drag over free slots, to add a device.");
                return;
            }

            // Blanks and gaps carry only their kind; servers also take a name and the thermal
            // fields.
            RackDevice template = new RackDevice() { Kind = kind };
            if (kind == RackDeviceKind.Server)
            {
                double heat, rise, liquid;
                string problem = readThermal(out heat, out rise, out liquid);
                if (problem.Length != 0)
                {
                    refuse(problem);
                    return;
                }
                template.Name = RackLayout.NextName(racks, "Server");
                template.HeatLoad = heat;
                template.TempRise = rise;
                template.LiquidPercent = liquid;
            }
            List<RackDevice> added;
            // AddToRacks returns an error text, empty on success, and the devices it created.
            string error = m_layout.AddToRacks(racks, bottom, height, template, out added);
            if (error.Length != 0)
            {
                refuse(error);
                return;
            }
            for (int i = 0; i < racks.Count; i++)
                RackLayout.KeepTotals(racks[i]);
            statusLabel.Text = "";
            elevation.RefreshLayout();
            // Each new device is paired with the rack that now holds it, so the elevation selects
            // exactly the added devices.
            elevation.Select(added.Select(d => (racks.First(r => r.Devices.Contains(d)), d)).ToList());
        }

        private void addServerButton_Click(object sender, EventArgs e) => add(RackDeviceKind.Server);

        private void addBlankButton_Click(object sender, EventArgs e) => add(RackDeviceKind.Blank);

        private void addGapButton_Click(object sender, EventArgs e) => add(RackDeviceKind.Gap);

        private void removeButton_Click(object sender, EventArgs e)
        {
            // The racks are taken before RemoveSelected runs, so their totals can be kept
            // afterwards.
            List<RackColumn> racks = elevation.Selected.Select(s => s.Rack).Distinct().ToList();
            elevation.RemoveSelected();
            foreach (RackColumn rack in racks)
                RackLayout.KeepTotals(rack);
        }

        #endregion

        private void okButton_Click(object sender, EventArgs e)
        {
            // Only a request; the dialog closes when the model answers Close.
            FireViewPropertyChanged(this, CreateCommandEventArgs("Apply", new Dictionary<string, object>()));
        }

        private void cancelButton_Click(object sender, EventArgs e)
        {
            // Esc also lands here, since this button is the form's CancelButton.
            DialogResult = DialogResult.Cancel;
            Close();
        }

        #region Designer

        private FlowLayoutPanel toolPanel;
        private Button addServerButton, addBlankButton, addGapButton, removeButton;
        private NumericUpDown heightNumericUpDown;
        private Panel elevationPanel;
        private RackElevation elevation;
        private TableLayoutPanel propertiesPanel;
        private TextBox nameTextBox, heatTextBox, riseTextBox, liquidTextBox;
        private Label airflowValueLabel, statusLabel;
        private Button setButton, okButton, cancelButton;

        /// <summary>
        /// Docked controls are laid out starting from the last one added: the bottom and tool
        /// panels take their edges first, then the properties panel. The elevation panel, added
        /// first, fills what is left, and its AutoScroll lets the elevation, placed at the origin,
        /// scroll when it is larger.
        /// </summary>
        private void InitializeComponent()
        {
            toolPanel = new FlowLayoutPanel() { Dock = DockStyle.Top, AutoSize = true, Padding = new Padding(6) };
            addServerButton = new Button() { Text = "Add Server", AutoSize = true };
            addBlankButton = new Button() { Text = "Add Blank", AutoSize = true };
            addGapButton = new Button() { Text = "Add Gap", AutoSize = true };
            removeButton = new Button() { Text = "Remove", AutoSize = true };
            heightNumericUpDown = new NumericUpDown() { Minimum = 1, Maximum = 60, Value = 1, Width = 50 };
            addServerButton.Click += new EventHandler(addServerButton_Click);
            addBlankButton.Click += new EventHandler(addBlankButton_Click);
            addGapButton.Click += new EventHandler(addGapButton_Click);
            removeButton.Click += new EventHandler(removeButton_Click);
            toolPanel.Controls.AddRange(new Control[] { addServerButton, addBlankButton, addGapButton, removeButton,
                new Label() { Text = "Height (U):", AutoSize = true, Margin = new Padding(12, 8, 0, 0) }, heightNumericUpDown });

            elevation = new RackElevation() { Location = new Point(0, 0) };
            elevationPanel = new Panel() { Dock = DockStyle.Fill, AutoScroll = true };
            elevationPanel.Controls.Add(elevation);

            propertiesPanel = new TableLayoutPanel() { Dock = DockStyle.Right, Width = 260, ColumnCount = 2, Padding = new Padding(6) };
            nameTextBox = new TextBox() { Width = 140 };
            heatTextBox = new TextBox() { Width = 140 };
            riseTextBox = new TextBox() { Width = 140 };
            liquidTextBox = new TextBox() { Width = 140 };
            airflowValueLabel = new Label() { AutoSize = true };
            setButton = new Button() { Text = "Set", AutoSize = true };
            setButton.Click += new EventHandler(setButton_Click);
            addProperty("Name", nameTextBox);
            addProperty("Heat load (W)", heatTextBox);
            addProperty("Temperature rise (K)", riseTextBox);
            addProperty("Heat to liquid (%)", liquidTextBox);
            addProperty("Airflow", airflowValueLabel);
            addProperty("", setButton);

            FlowLayoutPanel bottomPanel = new FlowLayoutPanel() { Dock = DockStyle.Bottom, AutoSize = true, FlowDirection = FlowDirection.RightToLeft, Padding = new Padding(6) };
            cancelButton = new Button() { Text = "Cancel" };
            okButton = new Button() { Text = "OK" };
            cancelButton.Click += new EventHandler(cancelButton_Click);
            okButton.Click += new EventHandler(okButton_Click);
            statusLabel = new Label() { AutoSize = true, ForeColor = Color.DarkRed, Margin = new Padding(6, 8, 6, 0) };
            bottomPanel.Controls.AddRange(new Control[] { cancelButton, okButton, statusLabel });

            Controls.Add(elevationPanel);
            Controls.Add(propertiesPanel);
            Controls.Add(toolPanel);
            Controls.Add(bottomPanel);
            CancelButton = cancelButton;
            ClientSize = new Size(900, 600);
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            Name = "RackBuilderView";
            Text = "Rack Builder";
        }

        private void addProperty(string label, Control control)
        {
            // RowCount++ hands back the old count as this row's index, so Name goes to row 0 and
            // Set to row 5.
            int row = propertiesPanel.RowCount++;
            propertiesPanel.Controls.Add(new Label() { Text = label, AutoSize = true, Margin = new Padding(0, 6, 0, 0) }, 0, row);
            propertiesPanel.Controls.Add(control, 1, row);
        }

        #endregion
    }
}
