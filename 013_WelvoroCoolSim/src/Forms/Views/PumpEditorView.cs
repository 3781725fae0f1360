/*
 * A pump editor window that exchanges string-keyed dictionaries with a controller through command
 * events. HandleCommandEvent routes incoming commands that fill the name, modelling method and
 * electric-power fields. User actions send "UpdateName", "UpdateModellingMethod", "UpdateData" and
 * "CreateLines" back through FireViewPropertyChanged. The modelling-method combo switches which
 * input is enabled, and Apply sends the parsed power value and then closes the window.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.UtilityControls;

namespace Welvoro.CoolSim.Forms.Views
{
    public partial class PumpEditorView : ViewBase
    {
        #region Constructors (1)

        public PumpEditorView(ICommContext context)
            : base(context)
        {
            // The control fields stay null until this runs, so no command can be handled before
            // it.
            InitializeComponent();
        }


        #endregion Constructors

        #region Methods (13)

        // Public Methods (1) 

        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            // Each known command passes args.Data on without a null check, so these commands
            // expect a dictionary; unknown names are ignored.
            switch (args.CommandName)
            {
                case "UpdateAndShowDialog":
                    this.updateAndShowDialog(args.Data);
                    break;
                case "Invalid":
                    invalid();
                    break;
                case "Refresh":
                    refresh(args.Data);
                    break;
                case "ReloadModellingMethod":
                    reloadModellingMethod(args.Data);
                    break;
                case "ReloadData":
                    reloadData(args.Data);
                    break;
                default:
                    break;
            }
        }
        // Private Methods (12) 

        private void updateAndShowDialog(Dictionary<string, object> data)
        {
            // All three keys must be present with exact types, or nothing is filled and the window
            // is not shown; for example, an int stored under ElectricPowerData fails the Double
            // test.
            if (data.ContainsKey("PumpName") && data["PumpName"] is string &&
                    data.ContainsKey("ModellingMethod") && data["ModellingMethod"] is string &&
                    data.ContainsKey("ElectricPowerData") && data["ElectricPowerData"] is Double)


            {
                string name = (data["PumpName"] as string);
                Double epdd = (Double)(data["ElectricPowerData"]);
                string method =(data["ModellingMethod"] as string) ;

                this.textBoxPumpName.Text =  name.ToString();
                this.textBoxElectricPowerPerUnitFlow.Text = epdd.ToString();
                // When this changes the combo's index, SelectedIndexChanged runs, which sets the
                // enabled inputs and also sends UpdateModellingMethod back to the controller.
                this.setModellingMethd(method);



                this.DialogResult = DialogResult.OK;

                this.Show();
            }
        }
        private void setModellingMethd(string method)
        {
            // Any unrecognised name, including null, falls back to the first item.
            switch (method)
            {
                case "Electric Power Per Unit of Flow":
                    this.comboBoxModellingMethod.SelectedIndex = 0;
                    break;
                case "Baseline Method":
                    this.comboBoxModellingMethod.SelectedIndex = 1;
                    break;
                default:
                    this.comboBoxModellingMethod.SelectedIndex = 0;
                    break;
            }
        }
        private void invalid()
        {
            DaylightMessageBox.Show("Some values aren't valid.\nCheck the entries, then try again.", "CoolSim"
     , MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
        private void refresh(Dictionary<string, object> data)
        {
            if ((data).ContainsKey("PumpName"))
            {
                this.textBoxPumpName.Text = data["PumpName"] as string;
            }
        }
        private void reloadModellingMethod(Dictionary<string, object> data)
        {
            if (data.ContainsKey("ReloadedModellingMethod") && data["ReloadedModellingMethod"] is string)
            {
                string a = Convert.ToString(data["ReloadedModellingMethod"]);

                // Setting Text on this drop-down list selects the matching item, so a change here
                // also runs the SelectedIndexChanged handler and echoes UpdateModellingMethod.
                this.comboBoxModellingMethod.Text = a;

            }
           
        }
        private void reloadData(Dictionary<string, object> data)
        {
            //if the data is the right format, re-update the pump data
            if (data.ContainsKey("ReloadedElectricPowerPerUnitFlowData") && data["ReloadedElectricPowerPerUnitFlowData"] is Double)
            {
                Double a = (Double)data["ReloadedElectricPowerPerUnitFlowData"];

                this.textBoxElectricPowerPerUnitFlow.Text = a.ToString();

            }
        }
        private void buttonRename_Click(object sender, EventArgs e)
        {
            Dictionary<string, object> d = new Dictionary<string, object>();

            // The adjusted name is written back to the box before it is sent, so the box shows
            // exactly what the controller receives.
            textBoxPumpName.Text = paraAllignedName(textBoxPumpName.Text);

            d.Add("PumpName", this.textBoxPumpName.Text);
            CommandEventArgs commandArg = this.CreateCommandEventArgs("UpdateName", d);
            this.FireViewPropertyChanged(this, commandArg);
        }
        private void comboBoxModellingMethod_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The two checks match the item text exactly. Choosing "Baseline Method" enables the
            // coefficients button and disables the power box; the first item does the reverse.
            if (this.comboBoxModellingMethod.Text == "Electric Power Per Unit of Flow")
            {
                this.buttonPumpPartLoadRatioCoefficients.Enabled = false;
                this.textBoxElectricPowerPerUnitFlow.Enabled = true;
            }
            if (this.comboBoxModellingMethod.Text == "Baseline Method")
            {
                this.buttonPumpPartLoadRatioCoefficients.Enabled = true;
                this.textBoxElectricPowerPerUnitFlow.Enabled = false;
            }

            // This is sent on every index change, including changes made in code by
            // setModellingMethd and reloadModellingMethod.
            Dictionary<string, object> data = new Dictionary<string, object>();
            data.Add("ModellingMethod", this.comboBoxModellingMethod.Text);
            CommandEventArgs commandArg = this.CreateCommandEventArgs("UpdateModellingMethod", data);
            this.FireViewPropertyChanged(this, commandArg);


        }
        private void buttonPumpPartLoadRatioCoefficients_Click(object sender, EventArgs e)
        {
            // A new editor is built on the shared context for each click.
            PumpPartLoadCoefficientsEditor pumpPartLoadCoefficientEditor = new PumpPartLoadCoefficientsEditor(this.Context);

            pumpPartLoadCoefficientEditor.Load();
        }
        private void buttonApply_Click(object sender, EventArgs e)
        {
            try
            {
                Double epdd = Convert.ToDouble(this.textBoxElectricPowerPerUnitFlow.Text);

                Dictionary<string, object> d = new Dictionary<string, object>() {{"ElectricPowerPerUnitFlowData", epdd}};

                CommandEventArgs commandArg = this.CreateCommandEventArgs("UpdateData", d);
                this.FireViewPropertyChanged(this, commandArg);

                this.DialogResult = DialogResult.OK;
                this.Close();
            }
            catch
            {
                invalid();
            }
        }
        private void buttonCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }
        private void buttonCreateLines_Click(object sender, EventArgs e)
        {
            // No data goes with this command. The window only has its DialogResult set here; Close
            // is not called.
            CommandEventArgs commandArg = this.CreateCommandEventArgs("CreateLines", null);
            this.FireViewPropertyChanged(this, commandArg);

            this.DialogResult = DialogResult.OK;
        }

        #endregion Methods
    }
}
