/*
 * A modal Windows Forms dialog for editing one server in a cooling simulation. A
 * "LoadAndShowDialog" command fills it from a dictionary of values and then shows it. While it is
 * open, edits to the heat-load, temperature-rise and heat-rejected fields each send a
 * "RefreshData" command carrying every current value, and an incoming "RefreshData" writes
 * recomputed values back into the fields. OK sends the values as "UpdateData", and Cancel sends
 * "Close". The server type captured at load time decides which fields are shown, read and sent, so
 * loading must come before any edit is meaningful.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSim.Forms.UserControls;

namespace Welvoro.CoolSim.Forms.Views
{
    public class ServerEditorView : ViewBase
    {
        #region Local Data Members

        /// <summary>
        /// Set only in loadAndShowDialog; until then it holds the enum's default. refreshData,
        /// oK_Click and TextChangedOnControl test it before touching the heat, flow and
        /// heat-rejected fields.
        /// </summary>
        ServerType
            m_serverType;              // Flag: indicates the type of the edited server (Vertical/Horizontal).

        #endregion

        #region Class constructor and initialization Method

        public ServerEditorView(ICommContext context) : base(context)
        {
            InitializeComponent();
            // Both value controls share one handler, so an edit in either resends the whole
            // current field set as a "RefreshData" command.
            expectedTemperatureRiseControl.TextChanged += TextChangedOnControl;
            heatLoadControl.TextChanged += TextChangedOnControl;
        }

        #endregion

        #region Command Event Handlers

        /// <summary>
        /// Unknown command names are ignored. Any exception, such as a missing key or a failed cast
        /// in args.Data, is swallowed, so fields already assigned before the failure keep their new
        /// values.
        /// </summary>
        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            try
            {
                switch (args.CommandName)
                {
                    case "LoadAndShowDialog":
                        loadAndShowDialog(args.Data);
                        break;
                    case "Close":
                        closeView();             // Close the form.
                        break;
                    case "InValid":
                        invalid();             // Show the Invalid Message.
                        break;
                    case "RefreshData":
                        refreshData(args.Data);
                        break;
                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Only ServerName and ServerHeight are checked. For a Server, a missing HeatLoad, FlowRate
        /// or HeatReject key throws, and HandleCommandEvent absorbs it after the name has already
        /// been updated.
        /// </summary>
        void refreshData(Dictionary<string, object> data)
        {
            // This method responsible to Refreshing Data at Server Editor.  
            if (!data.ContainsKey("ServerName") || !data.ContainsKey("ServerHeight"))
                return;
            txt_name.Text = data["ServerName"] as string;

            if (m_serverType == ServerType.Server)
            {
                heatLoadControl.Value = (double)data["HeatLoad"];
                double expTemp = Math.Round((double)data["ExpectedTemperatureRise"],3);
                // The value is written only when it differs from the shown one by at least 0.1.
                // With 25.00 shown, an incoming 25.04 is skipped and 25.15 is written, so small
                // rounding drift never replaces what is displayed.
                if(!(expTemp - expectedTemperatureRiseControl.Value < 0.1) || !(expTemp - expectedTemperatureRiseControl.Value > -0.1))
                    expectedTemperatureRiseControl.Value = Math.Round((double)data["ExpectedTemperatureRise"],3);
                flowRateControl.Value = (double)data["FlowRate"];
                // Setting a different text raises heatRejected's TextChanged, which sends another
                // "RefreshData". Identical text raises nothing.
                heatRejected.Text = data["HeatReject"].ToString();
                
            }
        }

        void invalid()
        {
            // This method responsible for showing the appropriate message when the user sets invalid data.
            DaylightMessageBox.Show
            (
                "Some values aren't valid.\nCheck the entries, then try again.",
                "Server",
                MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation
            );
        }

        void closeView()
        {
            // This method responsible for cancelling the dialog action and return to the previous dialog.  
            Close();
        }

        /// <summary>
        /// Four keys are checked. The code also reads ServerHeightPrafaredUnit, ServerColor and
        /// HeatReject for every type, plus the heat, temperature and flow keys for a Server.
        /// ShowDialog blocks until the form is closed.
        /// </summary>
        void loadAndShowDialog(Dictionary<string, object> data)
        {
            // This method responsible for showing the appropriate dialog when the user double click on Server diagram.
            // ... Loading all data of Server before showing the dialog.
            if (data.ContainsKey("ServerName") && data.ContainsKey("ServerHeight") && data.ContainsKey("ServerHeightQuanity") && data.ContainsKey("ServerType"))
            {
                txt_name.Text = data["ServerName"] as string;

                //sizeControl set Label to "Size" and set FloatUnitControl Enabled set to false.
                sizeControl.Label = "Size";
                sizeControl.Quantity = (QuantityEnum)data["ServerHeightQuanity"];
                // Size is shown for reference only. Its value is still read back into ServerHeight
                // on OK and on refresh.
                sizeControl.Enabled = false;
                sizeControl.PreferedUnit = (string)data["ServerHeightPrafaredUnit"];
                sizeControl.LoadFull((double)data["ServerHeight"], Context);
                m_serverType = (ServerType)data["ServerType"];

                if (m_serverType == ServerType.Server)
                {
                    heatLoadControl.Label = "HeatLoad";
                    heatLoadControl.Quantity = (QuantityEnum)data["HeatLoadQuantity"];
                    heatLoadControl.LoadFull((double)data["HeatLoad"], Context);
                    expectedTemperatureRiseControl.Label = "Temperature Rise Expected";
                    expectedTemperatureRiseControl.Quantity = (QuantityEnum)data["ExpectedTemperatureRiseQuantity"];
                    expectedTemperatureRiseControl.LoadFull((double)data["ExpectedTemperatureRise"], Context);
                    flowRateControl.Label = "Flow Rate";
                    flowRateControl.Quantity = (QuantityEnum)data["FlowRateQuantity"];
                    flowRateControl.LoadFull((double)data["FlowRate"], Context);
                    // Flow rate is display-only and is filled by "RefreshData" results rather than
                    // typed.
                    flowRateControl.Enabled = false;
                }
                else
                {
                    heatLoadControl.Visible = false;
                    expectedTemperatureRiseControl.Visible = false;
                    flowRateControl.Visible = false;
                    // Each hidden row frees vertical space, so the buttons move up 80 pixels and
                    // the panel and form shrink by 80. For example, OK moves from y 181 to y 101.
                    OK.Location = new Point(OK.Location.X, OK.Location.Y - 80);
                    Cancel.Location = new Point(Cancel.Location.X, Cancel.Location.Y - 80);
                    panel1.Height -= 80;
                    this.Height -= 80;
                }

                // The pattern test is false for null or any non-Color value, and the button and
                // dialog then keep their current colour.
                if (data["ServerColor"] is Color)
                {
                    colorDialogBtn.BackColor = (Color)data["ServerColor"];
                    colorDialogEditor.Color = (Color)data["ServerColor"];
                }
                // This assignment can raise heatRejected_TextChanged, and so send a "RefreshData",
                // before the dialog is visible.
                heatRejected.Text = data["HeatReject"].ToString();

                ShowDialog();
            }
        }

        /// <summary>
        /// The dialog result is ignored. ColorDialog keeps its previous Color when cancelled, so
        /// the button then shows the unchanged colour.
        /// </summary>
        private void colorDialog_Click(object sender, EventArgs e)
        {
            try
            {
                colorDialogEditor.FullOpen = true;
                colorDialogEditor.AllowFullOpen = true;
                colorDialogEditor.ShowDialog();
                colorDialogBtn.BackColor = colorDialogEditor.Color;
            }
            catch (Exception)
            {
                DaylightMessageBox.Show("The color couldn't be set.", "Server", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// The name is normalised and written back first, so the box shows exactly what is sent. A
        /// non-Server sends only name, height and colour. HeatReject goes as raw text. This handler
        /// does not close the form.
        /// </summary>
        private void oK_Click(object sender, EventArgs e)
        {

            // This method responsible for sending UpdateData command to controller.
            Dictionary<string, object> data = new Dictionary<string, object>();

            txt_name.Text = paraAllignedName(txt_name.Text);
            data.Add("ServerName", txt_name.Text);
            data.Add("ServerHeight", sizeControl.Value);
            data.Add("ServerColor", colorDialogEditor.Color);

            if (m_serverType == ServerType.Server)
            {
                data.Add("HeatLoad", heatLoadControl.Value);
                data.Add("ExpectedTemperatureRise", expectedTemperatureRiseControl.Value);
                data.Add("FlowRate", flowRateControl.Value);
                data.Add("HeatReject", heatRejected.Text);
            }

            CommandEventArgs command = CreateCommandEventArgs("UpdateData", data);
            FireViewPropertyChanged(this, command);
        }

        /// <summary>
        /// The button has no DialogResult and the control box is hidden, so this form closes only
        /// through closeView, when HandleCommandEvent receives "Close".
        /// </summary>
        private void cancel_Click(object sender, EventArgs e)
        {
            // This method responsible for sending Close command to controller.
            Dictionary<string, object> data = new Dictionary<string, object>();
            CommandEventArgs command = CreateCommandEventArgs("Close", data);
            FireViewPropertyChanged(this, command);
        }

        private void heatRejected_TextChanged(object sender, EventArgs e)
        {
            // The argument is unused and exists only to fit TextChangedOnControl's signature.
            TextChangedOnControl(1);
        }

        /// <summary>
        /// The parameter is ignored and the payload is rebuilt from the controls. It uses the same
        /// keys as oK_Click, but the name is sent unnormalised.
        /// </summary>
        private void TextChangedOnControl(double value)
        {
            // This method responsible for sending RefreshData command to controller.
            Dictionary<string, object> data = new Dictionary<string, object>();

            data.Add("ServerName", txt_name.Text);
            data.Add("ServerHeight", sizeControl.Value);
            data.Add("ServerColor", colorDialogEditor.Color);

            if (m_serverType == ServerType.Server)
            {
                data.Add("HeatLoad", heatLoadControl.Value);
                data.Add("ExpectedTemperatureRise", expectedTemperatureRiseControl.Value);
                data.Add("FlowRate", flowRateControl.Value);
                data.Add("HeatReject", heatRejected.Text);
            }

            CommandEventArgs command = CreateCommandEventArgs("RefreshData", data);
            FireViewPropertyChanged(this, command);
        }

        private void txt_name_Validating(object sender, CancelEventArgs e)
        {
            // A name is rejected when it is empty, whitespace-only or longer than 20 characters.
            // For example, "   " trims to length 0 and turns pink. Setting e.Cancel keeps focus in
            // the box until the name is fixed.
            if (sender is TextBoxBase)
            {
                // Make sure string length in valid.
                if ((sender as TextBoxBase).TextLength > 20 || (sender as TextBoxBase).TextLength == 0 || (sender as TextBoxBase).Text.Trim().Length == 0)
                {
                    // Invalid content so set error color and set cancelled flag.
                    (sender as TextBoxBase).BackColor = Color.LightPink;
                    e.Cancel = true;
                }
                else
                {
                    (sender as TextBoxBase).BackColor = Color.White;
                }
            }
        }

        #endregion

        #region Windows forms designer code

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private System.ComponentModel.IContainer components;
        private Label lbl_name;
        private Label lbl_heatRejected;
        private TextBox txt_name;
        private Button colorDialogBtn;                  // Server fields
        private FloatUnitControl expectedTemperatureRiseControl;
        private FloatUnitControl sizeControl;
        private FloatUnitControl flowRateControl;
        private System.Windows.Forms.Button OK;
        private System.Windows.Forms.Button Cancel;
        private ColorDialog colorDialogEditor;
        private FloatUnitControl heatLoadControl;
        private Panel panel1;
        private TextBox heatRejected;

        /// <summary>
        /// The labels, quantities and units set here are defaults. loadAndShowDialog overwrites
        /// those of sizeControl on every load, and those of the three other value controls only for
        /// a Server.
        /// </summary>
        private void InitializeComponent()
        {
            this.colorDialogEditor = new System.Windows.Forms.ColorDialog();
            this.panel1 = new System.Windows.Forms.Panel();
            this.lbl_name = new System.Windows.Forms.Label();
            this.lbl_heatRejected = new System.Windows.Forms.Label();
            this.Cancel = new System.Windows.Forms.Button();
            this.colorDialogBtn = new System.Windows.Forms.Button();
            this.OK = new System.Windows.Forms.Button();
            this.flowRateControl = new Welvoro.CoolSim.Forms.UserControls.FloatUnitControl();
            this.txt_name = new System.Windows.Forms.TextBox();
            this.heatRejected = new System.Windows.Forms.TextBox();
            this.sizeControl = new Welvoro.CoolSim.Forms.UserControls.FloatUnitControl();
            this.expectedTemperatureRiseControl = new Welvoro.CoolSim.Forms.UserControls.FloatUnitControl();
            this.heatLoadControl = new Welvoro.CoolSim.Forms.UserControls.FloatUnitControl();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.heatRejected);
            this.panel1.Controls.Add(this.lbl_name);
            this.panel1.Controls.Add(this.lbl_heatRejected);
            this.panel1.Controls.Add(this.Cancel);
            this.panel1.Controls.Add(this.colorDialogBtn);
            this.panel1.Controls.Add(this.OK);
            this.panel1.Controls.Add(this.flowRateControl);
            this.panel1.Controls.Add(this.txt_name);
            this.panel1.Controls.Add(this.sizeControl);
            this.panel1.Controls.Add(this.expectedTemperatureRiseControl);
            this.panel1.Controls.Add(this.heatLoadControl);
            this.panel1.Location = new System.Drawing.Point(3, 2);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(411, 218);
            this.panel1.TabIndex = 687;
            // 
            // lbl_name
            // 
            this.lbl_name.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.lbl_name.AutoSize = true;
            this.lbl_name.Location = new System.Drawing.Point(17, 12);
            this.lbl_name.Name = "lbl_name";
            this.lbl_name.Size = new System.Drawing.Size(38, 13);
            this.lbl_name.TabIndex = 662;
            this.lbl_name.Text = "Name ";
            // 
            // lbl_heatRejected
            // 
            this.lbl_heatRejected.AutoSize = true;
            this.lbl_heatRejected.Location = new System.Drawing.Point(3, 155);
            this.lbl_heatRejected.Name = "lbl_heatRejected";
            this.lbl_heatRejected.Size = new System.Drawing.Size(123, 13);
            this.lbl_heatRejected.TabIndex = 662;
            this.lbl_heatRejected.Text = "% Heat rejected by liquid";
            // 
            // Cancel
            // 
            this.Cancel.Location = new System.Drawing.Point(318, 181);
            this.Cancel.Name = "Cancel";
            this.Cancel.Size = new System.Drawing.Size(90, 25);
            this.Cancel.TabIndex = 685;
            this.Cancel.Text = "Cancel";
            this.Cancel.UseVisualStyleBackColor = true;
            this.Cancel.Click += new System.EventHandler(this.cancel_Click);
            // 
            // colorDialogBtn
            // 
            this.colorDialogBtn.Location = new System.Drawing.Point(328, 8);
            this.colorDialogBtn.Margin = new System.Windows.Forms.Padding(0);
            this.colorDialogBtn.Name = "colorDialogBtn";
            this.colorDialogBtn.Size = new System.Drawing.Size(74, 21);
            this.colorDialogBtn.TabIndex = 679;
            this.colorDialogBtn.Text = "Color";
            this.colorDialogBtn.UseVisualStyleBackColor = true;
            this.colorDialogBtn.Click += new System.EventHandler(this.colorDialog_Click);
            // 
            // OK
            // 
            this.OK.Location = new System.Drawing.Point(222, 181);
            this.OK.Name = "OK";
            this.OK.Size = new System.Drawing.Size(90, 25);
            this.OK.TabIndex = 684;
            this.OK.Text = "OK";
            this.OK.UseVisualStyleBackColor = true;
            this.OK.Click += new System.EventHandler(this.oK_Click);
            // 
            // flowRateControl
            // 
            this.flowRateControl.Label = "Flow Rate";
            this.flowRateControl.Location = new System.Drawing.Point(10, 124);
            this.flowRateControl.Name = "flowRateControl";
            this.flowRateControl.PreferedUnit = null;
            this.flowRateControl.Quantity = Welvoro.CoolSim.Forms.UserControls.QuantityEnum.VolumeFlowRate;
            this.flowRateControl.Size = new System.Drawing.Size(393, 25);
            this.flowRateControl.TabIndex = 683;
            this.flowRateControl.UnitBoxunit = "";
            // 
            // txt_name
            // 
            this.txt_name.Location = new System.Drawing.Point(103, 8);
            this.txt_name.Name = "txt_name";
            this.txt_name.Size = new System.Drawing.Size(220, 20);
            this.txt_name.TabIndex = 668;
            this.txt_name.Validating += new System.ComponentModel.CancelEventHandler(this.txt_name_Validating);
            // 
            // heatRejected
            // 
            this.heatRejected.Location = new System.Drawing.Point(128, 148);
            this.heatRejected.Name = "heatRejected";
            this.heatRejected.Size = new System.Drawing.Size(184, 20);
            this.heatRejected.TabIndex = 686;
            this.heatRejected.TextChanged += new System.EventHandler(this.heatRejected_TextChanged);
            // 
            // sizeControl
            // 
            this.sizeControl.Label = "Size";
            this.sizeControl.Location = new System.Drawing.Point(11, 34);
            this.sizeControl.Name = "sizeControl";
            this.sizeControl.PreferedUnit = null;
            this.sizeControl.Quantity = Welvoro.CoolSim.Forms.UserControls.QuantityEnum.Length;
            this.sizeControl.Size = new System.Drawing.Size(393, 28);
            this.sizeControl.TabIndex = 680;
            this.sizeControl.UnitBoxunit = "";
            // 
            // expectedTemperatureRiseControl
            // 
            this.expectedTemperatureRiseControl.Label = "Exp Temp Rise";
            this.expectedTemperatureRiseControl.Location = new System.Drawing.Point(11, 94);
            this.expectedTemperatureRiseControl.Name = "expectedTemperatureRiseControl";
            this.expectedTemperatureRiseControl.PreferedUnit = null;
            this.expectedTemperatureRiseControl.Quantity = Welvoro.CoolSim.Forms.UserControls.QuantityEnum.RelativeTemperature;
            this.expectedTemperatureRiseControl.Size = new System.Drawing.Size(393, 28);
            this.expectedTemperatureRiseControl.TabIndex = 682;
            this.expectedTemperatureRiseControl.UnitBoxunit = "";
            // 
            // heatLoadControl
            // 
            this.heatLoadControl.Label = "Heat Load";
            this.heatLoadControl.Location = new System.Drawing.Point(11, 64);
            this.heatLoadControl.Name = "heatLoadControl";
            this.heatLoadControl.PreferedUnit = null;
            this.heatLoadControl.Quantity = Welvoro.CoolSim.Forms.UserControls.QuantityEnum.Power;
            this.heatLoadControl.Size = new System.Drawing.Size(393, 28);
            this.heatLoadControl.TabIndex = 686;
            this.heatLoadControl.UnitBoxunit = "";
            // 
            // ServerEditorView
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.ClientSize = new System.Drawing.Size(416, 220);
            this.ControlBox = false;
            this.Controls.Add(this.panel1);
            this.MaximizeBox = false;
            this.Name = "ServerEditorView";
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.Text = "Server Details";
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion


    }
}
