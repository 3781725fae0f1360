/*
 * Dialog for editing a sensor's settings: sensor type, trigger criterion, a set point in
 * temperature or pressure units, and a maximum flow rate. Commands arrive through
 * HandleCommandEvent as a name plus a dictionary. Each handler checks its keys and types, fills
 * the controls, and for UpdateAndShowDialog shows the form modally. User edits travel the other
 * way: combo box changes and the Apply and Close buttons build a dictionary and raise it through
 * FireViewPropertyChanged under a command name such as UpdateData or RestoreData. The
 * m_disableUpdate flag, shared by the filling code and the change handlers, keeps values set by
 * code from being echoed back as user edits.
 */
namespace Welvoro.CoolSim.Forms.Views
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Windows.Forms;

	using Welvoro.Comm.Commands;
	using Welvoro.Comm.Context;
	using Welvoro.CoolSim.Forms.Controllers;
  
    /// <summary>
    /// Modal editor view; every outgoing change is a CommandEventArgs built by the base class with
    /// this view's context.
    /// </summary>
    public class VFDEditorViewMain : ViewBase
    {
        /// <summary>
        /// Raised only while updateAndShowDialog writes the controls, so the SelectedIndexChanged
        /// handlers stay silent during that stretch.
        /// </summary>
        private bool m_disableUpdate = false;

        private System.ComponentModel.IContainer components = null;
        private Label labelSensorType;
        private ComboBox comboBoxSensorType;
        private Label labelTriggerCriteria;
        private ComboBox comboBoxTriggerCriteria;
        private Label labelTempPress;
        private TextBox textBoxTempPress;
        /// <summary>
        /// One unit list serves both temperature and pressure; manageUnits replaces its designer
        /// items through DataSource.
        /// </summary>
        private ComboBox comboBoxTempPress;
        private Label labelFlowrate;
        private ComboBox comboBoxFLowrate;
        private TextBox textBoxFlowrate;
        private Button buttonClose;
        private Button buttonApply;

        /// <summary>
        /// The base constructor stores the context, may set Owner from the application's form and
        /// hooks FormClosed before the controls are built here.
        /// </summary>
        public VFDEditorViewMain(ICommContext context):base( context )
        {
            InitializeComponent();
        }

        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            // Unknown command names fall through and are ignored.
            switch (args.CommandName)
            {
                case "UpdateAndShowDialog":
                    updateAndShowDialog(args.Data);
                    break;
                case "ManageUnits":
                    manageUnits(args.Data);
                    break;
                case "ReloadData":
                    reloadData(args.Data);
                    break;
                case "ReloadTempAndPressureData":
                    reloadTempAndPressureData(args.Data);
                    break;
                case "ReloadFlowRateData":
                    reloadFlowRateData(args.Data);
                    break;
            }
        }

        private void updateAndShowDialog(Dictionary<string, object> data)
        {
            // If any key is missing or has the wrong type, nothing is filled and the dialog is not
            // shown.
            if (data.ContainsKey("TemperatureAndPressureData") && (data["TemperatureAndPressureData"] is double) &&
                data.ContainsKey("FlowrateData") && (data["FlowrateData"] is double) &&
                data.ContainsKey("SensorType") && (data["SensorType"] is string) &&
                data.ContainsKey("TriggerCriteria") && (data["TriggerCriteria"] is string) &&
                data.ContainsKey("PressureUnits") && (data["PressureUnits"] is string) &&
                data.ContainsKey("TemperatureUnits") && (data["TemperatureUnits"] is string) &&
                data.ContainsKey("FlowrateUnits") && (data["FlowrateUnits"] is string))
            {
                double tempPress = (double)data["TemperatureAndPressureData"];
                double FR = (double)data["FlowrateData"];
                string sensorType = data["SensorType"] as string;
                string triggerCriteria = data["TriggerCriteria"] as string;
                string pressureUnits = data["PressureUnits"] as string;
                string temperatureUnits = data["TemperatureUnits"] as string;
                string flowrateUnits = data["FlowrateUnits"] as string;

                // The sensor type is selected and sent explicitly before the flag is raised, so
                // the listener gets UpdateSensorType even when the selected index did not change.
                setSensorType(sensorType);
                CommandEventArgs cea;
                Dictionary<string, object> options;
                options = new Dictionary<string, object>();
                options.Add("SensorType", comboBoxSensorType.Text);
                cea = CreateCommandEventArgs("UpdateSensorType", options);
                FireViewPropertyChanged(this, cea);
                m_disableUpdate = true;
                textBoxTempPress.Text = tempPress.ToString();
                textBoxFlowrate.Text = FR.ToString();
                setTriggerCriteria(triggerCriteria);
                setPressureUnit(pressureUnits);
                setTemperatureUnit(temperatureUnits);
                setFlowrateUnit(flowrateUnits);
                m_disableUpdate = false;
                this.DialogResult = DialogResult.OK;
                // ShowDialog blocks until Apply or Close closes the form.
                this.ShowDialog();
            }
        }

        private void manageUnits(Dictionary<string, object> data)
        {
            // The Units array becomes the set point combo's list; its order decides what the
            // index-based setters below select.
            if (data.ContainsKey("Units") && (data["Units"] is string[]) &&
                data.ContainsKey("UnitType") && (data["UnitType"] is string) &&
                data.ContainsKey("SensorType") && (data["SensorType"] is string))
            {
                string[] tempUnits = data["Units"] as string[];
                string tempType = data["UnitType"] as string;
                string type = data["SensorType"] as string;
                // The label shows the unit type text passed in, replacing the designer's set point
                // caption.
                this.labelTempPress.Text = tempType;
                this.comboBoxTempPress.DataSource = tempUnits;
                setSensorType(type);
            }
        }

        private void reloadData(Dictionary<string, object> data)
        {
            // Returns quietly unless both values are present as doubles.
            if (!data.ContainsKey("TempPressData") || !(data["TempPressData"] is double) ||
                !data.ContainsKey("FlowrateData") || !(data["FlowrateData"] is double))
                return;
            // Conversion failures are swallowed, leaving the text boxes as they were.
            try
            {
                double tempPress = Convert.ToDouble(data["TempPressData"]);
                double FR = Convert.ToDouble(data["FRData"]);
                this.textBoxTempPress.Text = tempPress.ToString();
                this.textBoxFlowrate.Text = FR.ToString();
            }
            catch { }
        }

        private void reloadTempAndPressureData(Dictionary<string, object> data)
        {
            if (!data.ContainsKey("TempPressData") || !(data["TempPressData"] is double))
                return;
            try
            {
                double tempPress = Convert.ToDouble(data["TempPressData"]);
                this.textBoxTempPress.Text = tempPress.ToString();
            }
            catch { }
        }

        private void reloadFlowRateData(Dictionary<string, object> data)
        {
            // Reads the FRData key, so it expects the same key name that reloadData uses for its
            // flow value.
            if (!data.ContainsKey("FRData") || !(data["FRData"] is double))
                return;
            try
            {
                double FR = Convert.ToDouble(data["FRData"]);
                this.textBoxFlowrate.Text = FR.ToString();
            }
            catch { }
        }

        private void setTemperatureUnit(string unit)
        {
            // Indices assume the list supplied by manageUnits holds K, R, F, C in that order; an
            // unknown unit selects index 0, and an index past the list's end throws
            // ArgumentOutOfRangeException.
            switch (unit)
            {
                case "K": this.comboBoxTempPress.SelectedIndex = 0; break;
                case "R": this.comboBoxTempPress.SelectedIndex = 1; break;
                case "F": this.comboBoxTempPress.SelectedIndex = 2; break;
                case "C": this.comboBoxTempPress.SelectedIndex = 3; break;
                default: this.comboBoxTempPress.SelectedIndex = 0; break;
            }
        }

        private void setPressureUnit(string unit)
        {
            // Pressure units map to indices 0 to 4 of the same combo box, so the list must be the
            // pressure list when this runs; unknown units fall back to 0.
            switch (unit)
            {
                case "Pa": this.comboBoxTempPress.SelectedIndex = 0; break;
                case "mmHg": this.comboBoxTempPress.SelectedIndex = 1; break;
                case "in H20": this.comboBoxTempPress.SelectedIndex = 2; break;
                case "lbf/in2": this.comboBoxTempPress.SelectedIndex = 3; break;
                case "lbf/ft2": this.comboBoxTempPress.SelectedIndex = 4; break;
                default: this.comboBoxTempPress.SelectedIndex = 0; break;
            }
        }

        private void setFlowrateUnit(string unit)
        {
            // Matches the designer list m3/s, cfm; anything else selects m3/s.
            switch (unit)
            {
                case "m3/s": this.comboBoxFLowrate.SelectedIndex = 0; break; 
                case "cfm": this.comboBoxFLowrate.SelectedIndex = 1; break;
                default: this.comboBoxFLowrate.SelectedIndex = 0; break;
            }
        }

        private void setSensorType(string type)
        {
            // Temperature is 0 and Pressure is 1, as in the designer list; unknown types select
            // Temperature.
            switch (type)
            {
                case "Temperature": this.comboBoxSensorType.SelectedIndex = 0; break;
                case "Pressure": this.comboBoxSensorType.SelectedIndex = 1; break;
                default: this.comboBoxSensorType.SelectedIndex = 0; break;
            }
        }

        private void setTriggerCriteria(string trigger)
        {
            // The mapping follows the designer order Avg, RMS, Max, Min, so for example "Max"
            // selects index 2 and an unknown criterion selects Avg.
            switch (trigger)
            {
                case "Min": this.comboBoxTriggerCriteria.SelectedIndex = 3; break;
                case "Max": this.comboBoxTriggerCriteria.SelectedIndex = 2; break;
                case "Avg": this.comboBoxTriggerCriteria.SelectedIndex = 0; break;
                case "RMS": this.comboBoxTriggerCriteria.SelectedIndex = 1; break;
                default: this.comboBoxTriggerCriteria.SelectedIndex = 0; break;
            }
        }

        /// <summary>
        /// Both text boxes must parse as numbers, e.g. "12.5" becomes 12.5. If either fails, the
        /// exception is swallowed, nothing is sent and the dialog stays open.
        /// </summary>
        private void buttonApply_Click(object sender, System.EventArgs e)
        {
            try
            {
                Dictionary<string, object> dicOptions = new Dictionary<string, object>();
                dicOptions.Add("TemperatureAndPressureData", Convert.ToDouble(textBoxTempPress.Text));
                dicOptions.Add("FlowrateData", Convert.ToDouble(textBoxFlowrate.Text));
                CommandEventArgs cea = CreateCommandEventArgs("UpdateData", dicOptions);
                FireViewPropertyChanged(this, cea);
                this.DialogResult = DialogResult.OK;
                this.Close();
            }
            catch {  }
        }

        private void buttonClose_Click(object sender, System.EventArgs e)
        {
            // Sends RestoreData with an empty dictionary so the listener can discard edits already
            // sent by the combo box handlers, then closes with Cancel.
            Dictionary<string, object> dicOptions = new Dictionary<string, object>();
            CommandEventArgs cea = CreateCommandEventArgs("RestoreData", dicOptions);
            FireViewPropertyChanged(this, cea);
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        private void comboBoxSensorType_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // With DropDownList style, Text is the selected item, so the listener receives names
            // such as "Pressure".
            if (!m_disableUpdate)
            {
                Dictionary<string, object> data = new Dictionary<string, object>();
                data.Add("SensorType", comboBoxSensorType.Text);
                CommandEventArgs cea = CreateCommandEventArgs("UpdateSensorType", data);
                FireViewPropertyChanged(this, cea);
            }
        }

        private void comboBoxTriggerCriteria_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (!m_disableUpdate)
            {
                Dictionary<string, object> data = new Dictionary<string, object>();
                data.Add("TriggerCriteria", comboBoxTriggerCriteria.Text);
                CommandEventArgs cea = CreateCommandEventArgs("UpdateTriggerCriteria", data);
                FireViewPropertyChanged(this, cea);
            }
        }

        private void comboBoxTempPress_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            try
            {
                // Sends the current value together with the newly chosen unit, e.g. 20 and "F". If
                // the text box does not parse, the exception is swallowed and no event is raised.
                if (!m_disableUpdate)
                {
                    Dictionary<string, object> data = new Dictionary<string, object>();
                    data.Add("TemperatureAndPressureData", Convert.ToDouble(this.textBoxTempPress.Text));
                    data.Add("TemperatureAndPressureUnits", this.comboBoxTempPress.Text);
                    CommandEventArgs cea = CreateCommandEventArgs("UpdateTemperatureAndPressureUnits", data);
                    FireViewPropertyChanged(this, cea);
                }
            }
            catch { }
        }

        private void comboBoxFLowrate_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            try
            {
                // Same pattern as the set point handler, pairing the flow value with the chosen
                // flow unit.
                if (!m_disableUpdate)
                {
                    Dictionary<string, object> data = new Dictionary<string, object>();
                    data.Add("FlowrateData", Convert.ToDouble(this.textBoxFlowrate.Text));
                    data.Add("FlowrateUnits", this.comboBoxFLowrate.Text);
                    CommandEventArgs cea = CreateCommandEventArgs("UpdateFlowrateUnits", data);
                    FireViewPropertyChanged(this, cea);
                }
            }
            catch { }
        }

        protected override void Dispose(bool disposing)
        {
            // components is disposed only when it was assigned.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }


        /// <summary>
        /// Builds the controls and wires the four SelectedIndexChanged and two Click handlers; both
        /// text boxes start at "0.0000". ControlBox is off, leaving Apply and Close as the form's
        /// own buttons for closing it.
        /// </summary>
        private void InitializeComponent()
        {
            this.comboBoxFLowrate = new System.Windows.Forms.ComboBox();
            this.textBoxFlowrate = new System.Windows.Forms.TextBox();
            this.labelFlowrate = new System.Windows.Forms.Label();
            this.comboBoxTempPress = new System.Windows.Forms.ComboBox();
            this.textBoxTempPress = new System.Windows.Forms.TextBox();
            this.labelTempPress = new System.Windows.Forms.Label();
            this.comboBoxTriggerCriteria = new System.Windows.Forms.ComboBox();
            this.labelTriggerCriteria = new System.Windows.Forms.Label();
            this.comboBoxSensorType = new System.Windows.Forms.ComboBox();
            this.labelSensorType = new System.Windows.Forms.Label();
            this.buttonClose = new System.Windows.Forms.Button();
            this.buttonApply = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // comboBoxFLowrate
            // 
            this.comboBoxFLowrate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxFLowrate.FormattingEnabled = true;
            this.comboBoxFLowrate.Items.AddRange(new object[] {
            "m3/s",
            "cfm"});
            this.comboBoxFLowrate.Location = new System.Drawing.Point(210, 107);
            this.comboBoxFLowrate.Name = "comboBoxFLowrate";
            this.comboBoxFLowrate.Size = new System.Drawing.Size(62, 21);
            this.comboBoxFLowrate.TabIndex = 9;
            this.comboBoxFLowrate.SelectedIndexChanged += new System.EventHandler(this.comboBoxFLowrate_SelectedIndexChanged);
            // 
            // textBoxFlowrate
            // 
            this.textBoxFlowrate.Location = new System.Drawing.Point(126, 108);
            this.textBoxFlowrate.Name = "textBoxFlowrate";
            this.textBoxFlowrate.Size = new System.Drawing.Size(78, 20);
            this.textBoxFlowrate.TabIndex = 8;
            this.textBoxFlowrate.Text = "0.0000";
            // 
            // labelFlowrate
            // 
            this.labelFlowrate.AutoSize = true;
            this.labelFlowrate.Location = new System.Drawing.Point(3, 110);
            this.labelFlowrate.Name = "labelFlowrate";
            this.labelFlowrate.Size = new System.Drawing.Size(76, 13);
            this.labelFlowrate.TabIndex = 7;
            this.labelFlowrate.Text = "Max Flowrate :";
            // 
            // comboBoxTempPress
            // 
            this.comboBoxTempPress.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxTempPress.FormattingEnabled = true;
            this.comboBoxTempPress.Items.AddRange(new object[] {
            "Pressure",
            "Temperature"});
            this.comboBoxTempPress.Location = new System.Drawing.Point(210, 71);
            this.comboBoxTempPress.Name = "comboBoxTempPress";
            this.comboBoxTempPress.Size = new System.Drawing.Size(62, 21);
            this.comboBoxTempPress.TabIndex = 6;
            this.comboBoxTempPress.SelectedIndexChanged += new System.EventHandler(this.comboBoxTempPress_SelectedIndexChanged);
            // 
            // textBoxTempPress
            // 
            this.textBoxTempPress.Location = new System.Drawing.Point(126, 71);
            this.textBoxTempPress.Name = "textBoxTempPress";
            this.textBoxTempPress.Size = new System.Drawing.Size(79, 20);
            this.textBoxTempPress.TabIndex = 5;
            this.textBoxTempPress.Text = "0.0000";
            // 
            // labelTempPress
            // 
            this.labelTempPress.AutoSize = true;
            this.labelTempPress.Location = new System.Drawing.Point(1, 75);
            this.labelTempPress.Name = "labelTempPress";
            this.labelTempPress.Size = new System.Drawing.Size(119, 13);
            this.labelTempPress.TabIndex = 4;
            this.labelTempPress.Text = "Set Point Temperature :";
            // 
            // comboBoxTriggerCriteria
            // 
            this.comboBoxTriggerCriteria.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxTriggerCriteria.FormattingEnabled = true;
            this.comboBoxTriggerCriteria.Items.AddRange(new object[] {
            "Avg",
            "RMS",
            "Max",
            "Min "});
            this.comboBoxTriggerCriteria.Location = new System.Drawing.Point(90, 34);
            this.comboBoxTriggerCriteria.Name = "comboBoxTriggerCriteria";
            this.comboBoxTriggerCriteria.Size = new System.Drawing.Size(182, 21);
            this.comboBoxTriggerCriteria.TabIndex = 3;
            this.comboBoxTriggerCriteria.SelectedIndexChanged += new System.EventHandler(this.comboBoxTriggerCriteria_SelectedIndexChanged);
            // 
            // labelTriggerCriteria
            // 
            this.labelTriggerCriteria.AutoSize = true;
            this.labelTriggerCriteria.Location = new System.Drawing.Point(3, 38);
            this.labelTriggerCriteria.Name = "labelTriggerCriteria";
            this.labelTriggerCriteria.Size = new System.Drawing.Size(81, 13);
            this.labelTriggerCriteria.TabIndex = 2;
            this.labelTriggerCriteria.Text = "Trigger Criteria :";
            // 
            // comboBoxSensorType
            // 
            this.comboBoxSensorType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxSensorType.FormattingEnabled = true;
            this.comboBoxSensorType.Items.AddRange(new object[] {
            "Temperature",
            "Pressure"});
            this.comboBoxSensorType.Location = new System.Drawing.Point(90, 7);
            this.comboBoxSensorType.Name = "comboBoxSensorType";
            this.comboBoxSensorType.Size = new System.Drawing.Size(182, 21);
            this.comboBoxSensorType.TabIndex = 1;
            this.comboBoxSensorType.SelectedIndexChanged += new System.EventHandler(this.comboBoxSensorType_SelectedIndexChanged);
            // 
            // labelSensorType
            // 
            this.labelSensorType.AutoSize = true;
            this.labelSensorType.Location = new System.Drawing.Point(3, 9);
            this.labelSensorType.Name = "labelSensorType";
            this.labelSensorType.Size = new System.Drawing.Size(76, 13);
            this.labelSensorType.TabIndex = 0;
            this.labelSensorType.Text = "Sensor Type : ";
            // 
            // buttonClose
            // 
            this.buttonClose.Location = new System.Drawing.Point(197, 136);
            this.buttonClose.Name = "buttonClose";
            this.buttonClose.Size = new System.Drawing.Size(75, 23);
            this.buttonClose.TabIndex = 11;
            this.buttonClose.Text = "Close";
            this.buttonClose.UseVisualStyleBackColor = true;
            this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
            // 
            // buttonApply
            // 
            this.buttonApply.Location = new System.Drawing.Point(107, 136);
            this.buttonApply.Name = "buttonApply";
            this.buttonApply.Size = new System.Drawing.Size(75, 23);
            this.buttonApply.TabIndex = 10;
            this.buttonApply.Text = "Apply";
            this.buttonApply.UseVisualStyleBackColor = true;
            this.buttonApply.Click += new System.EventHandler(this.buttonApply_Click);
            // 
            // VFDEditorViewMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(278, 165);
            this.ControlBox = false;
            this.Controls.Add(this.buttonClose);
            this.Controls.Add(this.buttonApply);
            this.Controls.Add(this.comboBoxFLowrate);
            this.Controls.Add(this.textBoxFlowrate);
            this.Controls.Add(this.labelFlowrate);
            this.Controls.Add(this.comboBoxTempPress);
            this.Controls.Add(this.textBoxTempPress);
            this.Controls.Add(this.labelTempPress);
            this.Controls.Add(this.comboBoxTriggerCriteria);
            this.Controls.Add(this.labelTriggerCriteria);
            this.Controls.Add(this.comboBoxSensorType);
            this.Controls.Add(this.labelSensorType);
            this.Name = "VFDEditorViewMain";
            this.Text = "VFD Editor";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

    }
}
