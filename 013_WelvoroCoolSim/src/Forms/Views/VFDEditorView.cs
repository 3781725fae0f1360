/*
 * Edits a VFD's set point and its fan's top airflow in a modal dialog. The controller sends
 * "UpdateAndShowDialog" with a data dictionary, and updateAndShow loads it into the controls and
 * into per-quantity caches keyed by whether pressure is shown. Every edit to a text box, unit list
 * or radio button leads back to render, which checks both inputs through VfdRules, colours them,
 * enables or disables OK and lays the form out again. Changing a unit converts the number already
 * shown through the supplied converter. OK sends "UpdateData" but does not close the dialog; only
 * a later "Saved" command closes it, while the combining choice is sent on its own as soon as it
 * changes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;
using DpiUnits = Welvoro.Comm.Gui.DpiUnits;

namespace Welvoro.CoolSim.Forms.Views
{
    /// <summary>
    /// Sets a VFD's set point and its fan's top flowrate, and whether it follows temperature
    /// or pressure when no sensors fix that.
    /// </summary>
    public class VFDEditorView : ViewBase
    {
        /// <summary>
        /// Holds components that Dispose releases along with the form.
        /// </summary>
        private IContainer components;

        private Label titleLabel;
        private Label subtitle;
        private Label followsLabel;
        private Label followsValue;
        private RadioButton temperatureRadio;
        private RadioButton pressureRadio;
        private Label followsNote;
        private Label combineLabel;
        private ComboBox combineCombo;
        private Label combineNote;
        private Label setPointLabel;
        private TextBox setPointBox;
        private ComboBox setPointUnit;
        private Label setPointNote;
        private Label flowLabel;
        private TextBox flowBox;
        private ComboBox flowUnit;
        private Label flowNote;
        private StatusBanner banner;
        private DialogFooter footer;
        private Button okButton;
        private Button cancelButton;

        /// <summary>
        /// Layout sizes are logical pixels at 96 DPI; layoutContent and field scale them through
        /// px.
        /// </summary>
        private const int Edge = 24;
        private const int ContentWidth = 372;
        private const int SectionGap = 16;
        private const int FieldGap = 12;
        private const int UnitWidth = 112;

        /// <summary>
        /// While true, render and the change handlers return early, so filling controls from code
        /// neither checks, converts nor sends commands.
        /// </summary>
        private bool m_loading = false;
        /// <summary>
        /// True when at least one sensor is attached; the choice between temperature and pressure
        /// is then shown as the followsValue label instead of the radio buttons.
        /// </summary>
        private bool m_locked = false;
        /// <summary>
        /// Comes from the optional "TurningOn" entry; it shows the warning banner and renames OK.
        /// </summary>
        private bool m_turningOn = false;

        private int m_sensorCount = 0;
        /// <summary>
        /// Chooses which quantity the set point shows, and is the key into the three dictionaries
        /// below.
        /// </summary>
        private bool m_pressure = false;

        /// <summary>
        /// Keyed by m_pressure (true for pressure, false for temperature), these hold each
        /// quantity's unit list, last chosen unit and set point text, so switching the radio and
        /// back restores what was typed.
        /// </summary>
        private readonly Dictionary<bool, string[]> m_units = new Dictionary<bool, string[]>();
        private readonly Dictionary<bool, string> m_unit = new Dictionary<bool, string>();
        private readonly Dictionary<bool, string> m_text = new Dictionary<bool, string>();

        /// <summary>
        /// Takes a value, a quantity name, a from unit and a to unit, and returns the converted
        /// value; it is supplied as data["Convert"].
        /// </summary>
        private Func<double, string, string, string, double> m_convert;

        /// <summary>
        /// These record the unit the number in each box is currently written in; convertShown uses
        /// them as the unit to convert from.
        /// </summary>
        private string m_shownUnit;
        private string m_shownFlowUnit;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="context">ICommContext</param>
        public VFDEditorView(ICommContext context) : base(context)
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// See <see cref="IViewBase.HandleCommandEvent"/>
        /// </summary>
        /// <param name="sender">Sender</param>
        /// <param name="args">The command arguments.</param>
        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            switch (args.CommandName)
            {
                case "UpdateAndShowDialog":
                    this.updateAndShow(args.Data);
                    break;
                // OK only asks the controller to save, so the dialog closes with OK only when that
                // save is confirmed here.
                case "Saved":
                    this.DialogResult = DialogResult.OK;
                    this.Close();
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Indexed keys throw KeyNotFoundException when absent, and the direct casts throw on a
        /// missing or mistyped value; only "TurningOn" is optional.
        /// </summary>
        private void updateAndShow(Dictionary<string, object> data)
        {
            this.m_convert = data["Convert"] as Func<double, string, string, string, double>;

            // Setting Checked, SelectedItem and Text below raises events; this flag stops those
            // from running render or sending UpdateTriggerCriteria mid-load.
            this.m_loading = true;

            this.titleLabel.Text = data["CracName"] as string;

            // An absent or non-bool "TurningOn" counts as false.
            this.m_turningOn = data.TryGetValue("TurningOn", out object turningOn)
                && turningOn is bool && (bool)turningOn;

            // A null sensor list is treated as empty, which leaves the choice unlocked.
            List<string> sensorNames = data["SensorNames"] as List<string> ?? new List<string>();

            this.m_sensorCount = sensorNames.Count;
            this.m_locked = this.m_sensorCount > 0;
            // Any SensorType other than exactly "Pressure" means temperature.
            this.m_pressure = (data["SensorType"] as string) == "Pressure";

            this.m_units[true] = (string[])data["PressureUnits"];
            this.m_unit[true] = data["PressureUnit"] as string;
            this.m_text[true] = DetailsRules.Format((double)data["PressureSetPoint"]);

            this.m_units[false] = (string[])data["TemperatureUnits"];
            this.m_unit[false] = data["TemperatureUnit"] as string;
            this.m_text[false] = DetailsRules.Format((double)data["TemperatureSetPoint"]);

            this.subtitle.Text = "Variable frequency drive: its fan speed changes to hold " +
                                 "its sensors at a set point.";

            this.followsValue.Text = VfdRules.Follows(this.m_sensorCount, this.m_pressure);
            this.followsNote.Text = VfdRules.FollowsNote(sensorNames, this.m_pressure);

            this.followsValue.Visible = this.m_locked;
            this.temperatureRadio.Visible = this.pressureRadio.Visible = !this.m_locked;

            this.temperatureRadio.Checked = !this.m_pressure;
            this.pressureRadio.Checked = this.m_pressure;

            string trigger = data["TriggerCriteria"] as string;

            // An unknown trigger value falls back to the first item, "Avg".
            this.combineCombo.SelectedItem =
                this.combineCombo.Items.Cast<Choice>().FirstOrDefault(c => c.Value == trigger)
                ?? this.combineCombo.Items[0];

            // Must follow the setting of m_pressure, since that picks which cached units and text
            // are shown.
            this.showSetPoint();

            fillUnits(this.flowUnit, (string[])data["FlowrateUnits"], data["FlowrateUnit"] as string);
            this.m_shownFlowUnit = data["FlowrateUnit"] as string;
            this.flowBox.Text = DetailsRules.Format((double)data["Flowrate"]);

            this.banner.Visible = this.m_turningOn;

            if (this.m_turningOn)
            {
                // Any airflow name other than "Fan Curve Data" is described as constant.
                bool constant = (data["AirflowName"] as string) != "Fan Curve Data";

                this.banner.Set(MessageIcon.Warning, false, "Turns on its VFD",
                    "Its airflow is " + (constant ? "constant" : "set by its fan curve") + " now; " +
                    "with the VFD on, it follows its sensors. Cancel keeps it " +
                    (constant ? "constant" : "on its fan curve") + ".");

                this.okButton.Text = "Turn on VFD";
            }

            this.footer.Arrange(new Button[] { this.okButton, this.cancelButton }, this);

            // Cleared before render because render does nothing while loading.
            this.m_loading = false;

            this.render();

            this.setPointBox.SelectAll();
            this.ActiveControl = this.setPointBox;

            // Blocks until the dialog is closed by "Saved" or by Cancel.
            this.ShowDialog();
        }

        /// <summary>
        /// Rebuilds the list, then selects the entry whose value matches, else the first; an empty
        /// unit array makes Items[0] throw.
        /// </summary>
        private static void fillUnits(ComboBox combo, string[] units, string selected)
        {
            combo.Items.Clear();

            foreach (string unit in units)
            {
                combo.Items.Add(new Choice { Value = unit, Text = DetailsRules.UnitLabel(unit) });
            }

            combo.SelectedItem = combo.Items.Cast<Choice>()
                .FirstOrDefault(c => c.Value == selected) ?? combo.Items[0];
        }

        /// <summary>
        /// Saves and restores m_loading so it can run during the load (already true) and from the
        /// radio handler (false) without the refill raising render or a unit conversion.
        /// </summary>
        private void showSetPoint()
        {
            var was = this.m_loading;

            this.m_loading = true;

            fillUnits(this.setPointUnit, this.m_units[this.m_pressure], this.m_unit[this.m_pressure]);

            this.m_shownUnit = this.m_unit[this.m_pressure];
            this.setPointBox.Text = this.m_text[this.m_pressure];

            this.m_loading = was;
        }

        private string unitOf(ComboBox combo)
        {
            return (combo.SelectedItem as Choice)?.Value;
        }

        /// <summary>
        /// Reads as "Avg" when nothing is selected.
        /// </summary>
        private string trigger =>
            (this.combineCombo.SelectedItem as Choice)?.Value ?? "Avg";

        /// <summary>
        /// Passes the selected unit's display label along with the text to the parser.
        /// </summary>
        private bool tryRead(TextBox box, ComboBox unit, out double value)
        {
            return DetailsRules.TryParseNumber(box.Text, DetailsRules.UnitLabel(this.unitOf(unit)), out value);
        }

        /// <summary>
        /// Gives NaN for pressure or for text that does not parse; otherwise the temperature is
        /// turned into kelvin so VfdRules checks it on one scale whatever unit was chosen.
        /// </summary>
        private double setPointKelvin()
        {
            if (this.m_pressure || !this.tryRead(this.setPointBox, this.setPointUnit, out double value))
            {
                return double.NaN;
            }

            return this.m_convert(value, "Temperature", this.unitOf(this.setPointUnit), "K");
        }

        /// <summary>
        /// Null means the set point is acceptable, as render and valid both rely on.
        /// </summary>
        private string setPointProblem()
        {
            bool entered = this.tryRead(this.setPointBox, this.setPointUnit, out _);

            return VfdRules.SetPointProblem(entered, this.m_pressure, this.setPointKelvin());
        }

        private string flowProblem()
        {
            bool entered = this.tryRead(this.flowBox, this.flowUnit, out double value);

            return VfdRules.FlowProblem(entered, value);
        }

        private bool valid => this.setPointProblem() == null && this.flowProblem() == null;

        /// <summary>
        /// Hard problems come first; the plausibility warning only shows for a value with no
        /// problem, and it does not disable OK.
        /// </summary>
        private void render()
        {
            if (this.m_loading)
            {
                return;
            }

            this.combineNote.Text = VfdRules.CombineNote(this.m_sensorCount);

            string problem = this.setPointProblem();
            double wanted = this.setPointKelvin();

            if (problem != null)
            {
                mark(this.setPointBox, this.setPointNote, DaylightTheme.InvalidTint, DaylightTheme.Danger, problem);
            }
            else if (VfdRules.Implausible(this.m_pressure, wanted))
            {
                mark(this.setPointBox, this.setPointNote, DaylightTheme.WarningTint, DaylightTheme.Warning,
                    "Far from any room's temperature. Check the number and its unit.");
            }
            else
            {
                mark(this.setPointBox, this.setPointNote, DaylightTheme.Surface, DaylightTheme.InkMuted,
                    "Its fan speed changes to hold " + VfdRules.Held(this.m_sensorCount, this.trigger) + " here.");
            }

            string flow = this.flowProblem();

            mark(this.flowBox, this.flowNote,
                flow == null ? DaylightTheme.Surface : DaylightTheme.InvalidTint,
                flow == null ? DaylightTheme.InkMuted : DaylightTheme.Danger,
                flow ?? "Its airflow with the fan at full speed.");

            bool ok = problem == null && flow == null;

            this.okButton.Enabled = ok;

            DaylightTheme.SetPrimary(this.okButton, ok);

            // With no AcceptButton, Enter does not submit invalid input.
            this.AcceptButton = ok ? this.okButton : null;

            // Laid out last because the note texts just set can change their heights.
            this.layoutContent();
        }

        private static void mark(TextBox box, Label note, Color fill, Color ink, string text)
        {
            box.BackColor = fill;
            note.ForeColor = ink;
            note.Text = text;
        }

        private int px(int logical) => DpiUnits.Px(this, logical);

        /// <summary>
        /// Controls are stacked top to bottom with y tracking the next free row; the top and bottom
        /// margins equal the side margin. At 96 DPI the client width is 372 + 2 × 24 = 420,
        /// matching the initial size.
        /// </summary>
        private void layoutContent()
        {
            int x = this.px(Edge);
            int width = this.px(ContentWidth);

            this.SuspendLayout();

            int y = x;

            this.titleLabel.SetBounds(x, y, width, this.titleLabel.PreferredHeight);
            y = this.titleLabel.Bottom + this.px(2);
            this.subtitle.SetBounds(x, y, width,
                this.subtitle.GetPreferredSize(new Size(width, 0)).Height);
            y = this.subtitle.Bottom + this.px(SectionGap);

            this.followsLabel.SetBounds(x, y, width, this.followsLabel.PreferredHeight);
            y = this.followsLabel.Bottom + this.px(4);

            if (this.m_locked)
            {
                this.followsValue.SetBounds(x, y, width, this.followsValue.PreferredHeight);
                y = this.followsValue.Bottom;
            }
            else
            {
                Size tSize = this.temperatureRadio.GetPreferredSize(Size.Empty);
                this.temperatureRadio.SetBounds(x, y, tSize.Width, tSize.Height);

                Size pSize = this.pressureRadio.GetPreferredSize(Size.Empty);
                // The pressure radio sits 20 logical pixels to the right of the temperature radio,
                // each at its preferred size.
                this.pressureRadio.SetBounds(this.temperatureRadio.Right + this.px(20), y, pSize.Width, pSize.Height);

                y = this.temperatureRadio.Bottom;
            }

            this.followsNote.SetBounds(x, y + this.px(2), width,
                this.followsNote.GetPreferredSize(new Size(width, 0)).Height);
            y = this.followsNote.Bottom + this.px(FieldGap);

            y = field(this.combineLabel, this.combineCombo, null, this.combineNote, y, width) + this.px(FieldGap);
            y = field(this.setPointLabel, this.setPointBox, this.setPointUnit, this.setPointNote, y, width) + this.px(FieldGap);
            y = field(this.flowLabel, this.flowBox, this.flowUnit, this.flowNote, y, width);

            // The banner takes space only when the VFD is being turned on.
            if (this.m_turningOn)
            {
                y += this.px(SectionGap);
                this.banner.SetBounds(x, y, width, this.banner.PreferredHeight(width));
                y = this.banner.Bottom;
            }

            y += x;

            // The footer's height is added below the content.
            var content = new Size(width + 2 * x, y + this.footer.Height);

            // Assigned only on a change, to avoid resizing the form on every render.
            if (this.ClientSize != content)
            {
                this.ClientSize = content;
            }

            this.ResumeLayout(true);
        }

        // A label above its input and, when there is one, the unit list beside it.
        private int field(Label label, Control input, ComboBox unit, Label note, int y, int width)
        {
            int x = this.px(Edge);

            label.SetBounds(x, y, width, label.PreferredHeight);
            y = label.Bottom + this.px(4);

            if (unit == null)
            {
                input.SetBounds(x, y, width, input.Height);
            }
            else
            {
                int unitWidth = this.px(UnitWidth);

                // At 96 DPI the input is 372 − 112 − 8 = 252 pixels wide and the unit list starts
                // at 24 + 372 − 112 = 284, leaving an 8-pixel gap.
                input.SetBounds(x, y, width - unitWidth - this.px(8), input.Height);
                unit.SetBounds(x + width - unitWidth, y, unitWidth, unit.Height);
            }

            // The note goes under whichever of the input and the unit list reaches lower.
            y = Math.Max(input.Bottom, unit == null ? 0 : unit.Bottom);
            note.SetBounds(x, y + this.px(2), width, note.GetPreferredSize(new Size(width, 0)).Height);

            return note.Bottom;
        }

        private void okButton_Click(object sender, EventArgs e)
        {
            // Refreshes the marks so the user sees why nothing happens when the input is invalid.
            this.render();

            if (!this.valid)
            {
                return;
            }

            // Both reads are known to succeed after the valid check; values go out in the units
            // currently selected, not converted.
            this.tryRead(this.setPointBox, this.setPointUnit, out double setPoint);
            this.tryRead(this.flowBox, this.flowUnit, out double flow);

            this.FireViewPropertyChanged(this, this.CreateCommandEventArgs("UpdateData",
                new Dictionary<string, object>
                {
                    { "SensorType", this.m_pressure ? "Pressure" : "Temperature" },
                    { "SetPoint", setPoint },
                    { "SetPointUnit", this.unitOf(this.setPointUnit) },
                    { "Flowrate", flow },
                    { "FlowrateUnit", this.unitOf(this.flowUnit) }
                }));
        }

        /// <summary>
        /// Both radios raise this when the choice changes; only the newly checked one acts.
        /// </summary>
        private void typeRadio_CheckedChanged(object sender, EventArgs e)
        {
            if (this.m_loading || !((RadioButton)sender).Checked)
            {
                return;
            }

            // The current text and unit are stored under the old quantity before m_pressure flips,
            // so switching back restores them.
            this.m_text[this.m_pressure] = this.setPointBox.Text;
            this.m_unit[this.m_pressure] = this.unitOf(this.setPointUnit);

            this.m_pressure = sender == this.pressureRadio;

            this.showSetPoint();
            this.render();
        }

        private void setPointUnit_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Rewrites the number in the new unit, so a value keeps its meaning when only its unit
            // changes.
            this.m_shownUnit = this.convertShown(this.setPointBox, this.setPointUnit,
                this.m_pressure ? "Pressure" : "Temperature", this.m_shownUnit);

            this.render();
        }

        private void flowUnit_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.m_shownFlowUnit = this.convertShown(this.flowBox, this.flowUnit, "VolumeFlowRate", this.m_shownFlowUnit);

            this.render();
        }

        /// <summary>
        /// Always returns the newly selected unit for the caller to record; during load, with no
        /// unit on either side, or with an unchanged unit, nothing is converted. Text that does not
        /// parse is left as it is.
        /// </summary>
        private string convertShown(TextBox box, ComboBox combo, string quantity, string from)
        {
            string to = this.unitOf(combo);

            if (this.m_loading || from == null || to == null || from == to)
            {
                return to;
            }

            if (DetailsRules.TryParseNumber(box.Text, DetailsRules.UnitLabel(from), out double value))
            {
                bool was = this.m_loading;

                // Suppresses the TextChanged render; the caller renders once afterwards.
                this.m_loading = true;
                box.Text = DetailsRules.Format(this.m_convert(value, quantity, from, to));
                this.m_loading = was;
            }

            return to;
        }

        private void combineCombo_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (this.m_loading)
            {
                return;
            }

            // The combining choice goes to the controller at once as its own command, apart from
            // UpdateData.
            this.FireViewPropertyChanged(this, this.CreateCommandEventArgs("UpdateTriggerCriteria",
                new Dictionary<string, object> { { "TriggerCriteria", this.trigger } }));

            this.render();
        }

        /// <summary>
        /// Shared TextChanged handler for both input boxes.
        /// </summary>
        private void changed(object sender, EventArgs e)
        {
            this.render();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null)
            {
                this.components.Dispose();
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// ToString returns Text so the combo boxes show it, while Value is the code the code
        /// compares and sends.
        /// </summary>
        private sealed class Choice
        {
            public string Value;
            public string Text;
            public override string ToString() => this.Text;
        }

        /// <summary>
        /// UseMnemonic lets the ampersand in a field label's text give an Alt shortcut.
        /// </summary>
        private static Label fieldLabel(string text) => new Label
        {
            Text = text,
            AutoSize = false,
            Font = DaylightTheme.Strong,
            UseMnemonic = true
        };

        /// <summary>
        /// Notes show an ampersand literally, since their text comes from rules and input.
        /// </summary>
        private static Label noteLabel(string name) => new Label
        {
            Name = name,
            AutoSize = false,
            ForeColor = DaylightTheme.InkMuted,
            UseMnemonic = false
        };

        /// <summary>
        /// DropDownList allows only the listed units to be chosen, so unitOf always returns a known
        /// unit or null.
        /// </summary>
        private static ComboBox unitCombo(string name) => new ComboBox
        {
            Name = name,
            DropDownStyle = ComboBoxStyle.DropDownList
        };

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();

            this.SuspendLayout();

            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.Font = DaylightTheme.Body;
            this.BackColor = DaylightTheme.Surface;
            this.Text = "VFD Settings";
            this.Name = "VFDEditorView";

            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterParent;

            this.titleLabel = new Label
            {
                Name = "titleLabel",
                AutoSize = false,
                AutoEllipsis = true,
                Font = DaylightTheme.Title,
                UseMnemonic = false
            };

            this.subtitle = new Label
            {
                Name = "subtitle",
                AutoSize = false,
                ForeColor = DaylightTheme.InkSecondary,
                UseMnemonic = false
            };

            this.followsLabel = fieldLabel("Follows");

            this.followsValue = new Label
            {
                Name = "followsValue",
                AutoSize = false,
                AutoEllipsis = true,
                UseMnemonic = false
            };

            this.temperatureRadio = new RadioButton
            {
                Name = "temperatureRadio",
                Text = "&Temperature",
                AutoSize = true
            };
            this.temperatureRadio.CheckedChanged += this.typeRadio_CheckedChanged;

            this.pressureRadio = new RadioButton
            {
                Name = "pressureRadio",
                Text = "&Pressure",
                AutoSize = true
            };
            this.pressureRadio.CheckedChanged += this.typeRadio_CheckedChanged;

            this.followsNote = noteLabel("followsNote");

            this.combineLabel = fieldLabel("&Combine readings by");

            this.combineCombo = new ComboBox
            {
                Name = "combineCombo",
                DropDownStyle = ComboBoxStyle.DropDownList
            };
            this.combineCombo.Items.AddRange(new object[]
            {
                new Choice { Value = "Avg", Text = "Average" },
                new Choice { Value = "Max", Text = "Highest" },
                new Choice { Value = "Min", Text = "Lowest" },
                new Choice { Value = "RMS", Text = "Root mean square" }
            });
            this.combineCombo.SelectedIndexChanged += this.combineCombo_SelectedIndexChanged;

            this.combineNote = noteLabel("combineNote");

            this.setPointLabel = fieldLabel("&Set point");

            this.setPointBox = new TextBox { Name = "setPointBox" };
            this.setPointBox.TextChanged += this.changed;

            this.setPointUnit = unitCombo("setPointUnit");
            this.setPointUnit.SelectedIndexChanged += this.setPointUnit_SelectedIndexChanged;

            this.setPointNote = noteLabel("setPointNote");

            this.flowLabel = fieldLabel("&Maximum airflow");

            this.flowBox = new TextBox { Name = "flowBox" };
            this.flowBox.TextChanged += this.changed;

            this.flowUnit = unitCombo("flowUnit");
            this.flowUnit.SelectedIndexChanged += this.flowUnit_SelectedIndexChanged;

            this.flowNote = noteLabel("flowNote");

            this.banner = new StatusBanner { Name = "banner", Visible = false };

            this.footer = new DialogFooter();

            this.okButton = new Button
            {
                Name = "okButton",
                Text = "OK",
                UseVisualStyleBackColor = false
            };
            this.okButton.Click += this.okButton_Click;

            this.cancelButton = new Button
            {
                Name = "cancelButton",
                Text = "Cancel",
                UseVisualStyleBackColor = false,
                DialogResult = DialogResult.Cancel
            };

            this.footer.Add(this.okButton);
            this.footer.Add(this.cancelButton);

            Control[] controls = {
                this.titleLabel, this.subtitle,
                this.followsLabel, this.followsValue, this.temperatureRadio, this.pressureRadio, this.followsNote,
                this.combineLabel, this.combineCombo, this.combineNote,
                this.setPointLabel, this.setPointBox, this.setPointUnit, this.setPointNote,
                this.flowLabel, this.flowBox, this.flowUnit, this.flowNote,
                this.banner
            };

            for (int i = 0; i < controls.Length; i++)
            {
                controls[i].TabIndex = i;
            }

            this.footer.TabIndex = controls.Length;

            this.Controls.AddRange(controls);
            this.Controls.Add(this.footer);

            this.ClientSize = new Size(420, 420);

            this.ResumeLayout(false);
        }
    }
}
