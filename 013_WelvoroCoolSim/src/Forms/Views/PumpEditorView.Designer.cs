namespace Welvoro.CoolSim.Forms.Views
{
    partial class PumpEditorView
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.groupBoxPumpName = new System.Windows.Forms.GroupBox();
            this.buttonRename = new System.Windows.Forms.Button();
            this.textBoxPumpName = new System.Windows.Forms.TextBox();
            this.labelPumpName = new System.Windows.Forms.Label();
            this.tabControlGeneral = new System.Windows.Forms.TabControl();
            this.tabPageGeneral = new System.Windows.Forms.TabPage();
            this.buttonCreateLines = new System.Windows.Forms.Button();
            this.labelUnit = new System.Windows.Forms.Label();
            this.groupBoxPumpStatus = new System.Windows.Forms.GroupBox();
            this.radioButtonPumpOff = new System.Windows.Forms.RadioButton();
            this.radioButtonPumpOn = new System.Windows.Forms.RadioButton();
            this.buttonPumpPartLoadRatioCoefficients = new System.Windows.Forms.Button();
            this.textBoxElectricPowerPerUnitFlow = new System.Windows.Forms.TextBox();
            this.labelElectricPowerPerUnitFlow = new System.Windows.Forms.Label();
            this.comboBoxModellingMethod = new System.Windows.Forms.ComboBox();
            this.splitter1 = new System.Windows.Forms.Splitter();
            this.labelModellingMethod = new System.Windows.Forms.Label();
            this.flowLayoutPanel1 = new System.Windows.Forms.FlowLayoutPanel();
            this.buttonApply = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.tableLayoutPanel1.SuspendLayout();
            this.groupBoxPumpName.SuspendLayout();
            this.tabControlGeneral.SuspendLayout();
            this.tabPageGeneral.SuspendLayout();
            this.groupBoxPumpStatus.SuspendLayout();
            this.flowLayoutPanel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 1;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel1.Controls.Add(this.groupBoxPumpName, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.tabControlGeneral, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.flowLayoutPanel1, 0, 2);
            this.tableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tableLayoutPanel1.Location = new System.Drawing.Point(0, 0);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 3;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle());
            this.tableLayoutPanel1.Size = new System.Drawing.Size(370, 300);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // groupBoxPumpName
            // 
            this.groupBoxPumpName.Controls.Add(this.buttonRename);
            this.groupBoxPumpName.Controls.Add(this.textBoxPumpName);
            this.groupBoxPumpName.Controls.Add(this.labelPumpName);
            this.groupBoxPumpName.Dock = System.Windows.Forms.DockStyle.Fill;
            this.groupBoxPumpName.Location = new System.Drawing.Point(3, 3);
            this.groupBoxPumpName.Name = "groupBoxPumpName";
            this.groupBoxPumpName.Size = new System.Drawing.Size(364, 48);
            this.groupBoxPumpName.TabIndex = 0;
            this.groupBoxPumpName.TabStop = false;
            // 
            // buttonRename
            // 
            this.buttonRename.Location = new System.Drawing.Point(278, 14);
            this.buttonRename.Name = "buttonRename";
            this.buttonRename.Size = new System.Drawing.Size(75, 23);
            this.buttonRename.TabIndex = 2;
            this.buttonRename.Text = "Rename";
            this.buttonRename.UseVisualStyleBackColor = true;
            this.buttonRename.Click += new System.EventHandler(this.buttonRename_Click);
            // 
            // textBoxPumpName
            // 
            this.textBoxPumpName.Location = new System.Drawing.Point(126, 16);
            this.textBoxPumpName.Name = "textBoxPumpName";
            this.textBoxPumpName.Size = new System.Drawing.Size(146, 20);
            this.textBoxPumpName.TabIndex = 1;
            // 
            // labelPumpName
            // 
            this.labelPumpName.AutoSize = true;
            this.labelPumpName.Location = new System.Drawing.Point(7, 20);
            this.labelPumpName.Name = "labelPumpName";
            this.labelPumpName.Size = new System.Drawing.Size(68, 13);
            this.labelPumpName.TabIndex = 0;
            this.labelPumpName.Text = "Pump Name:";
            // 
            // tabControlGeneral
            // 
            this.tabControlGeneral.Controls.Add(this.tabPageGeneral);
            this.tabControlGeneral.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControlGeneral.Location = new System.Drawing.Point(3, 57);
            this.tabControlGeneral.Name = "tabControlGeneral";
            this.tabControlGeneral.SelectedIndex = 0;
            this.tabControlGeneral.Size = new System.Drawing.Size(364, 204);
            this.tabControlGeneral.TabIndex = 1;
            // 
            // tabPageGeneral
            // 
            this.tabPageGeneral.Controls.Add(this.buttonCreateLines);
            this.tabPageGeneral.Controls.Add(this.labelUnit);
            this.tabPageGeneral.Controls.Add(this.groupBoxPumpStatus);
            this.tabPageGeneral.Controls.Add(this.buttonPumpPartLoadRatioCoefficients);
            this.tabPageGeneral.Controls.Add(this.textBoxElectricPowerPerUnitFlow);
            this.tabPageGeneral.Controls.Add(this.labelElectricPowerPerUnitFlow);
            this.tabPageGeneral.Controls.Add(this.comboBoxModellingMethod);
            this.tabPageGeneral.Controls.Add(this.splitter1);
            this.tabPageGeneral.Controls.Add(this.labelModellingMethod);
            this.tabPageGeneral.Location = new System.Drawing.Point(4, 22);
            this.tabPageGeneral.Name = "tabPageGeneral";
            this.tabPageGeneral.Padding = new System.Windows.Forms.Padding(3);
            this.tabPageGeneral.Size = new System.Drawing.Size(356, 178);
            this.tabPageGeneral.TabIndex = 0;
            this.tabPageGeneral.Text = "General";
            this.tabPageGeneral.UseVisualStyleBackColor = true;
            // 
            // buttonCreateLines
            // 
            this.buttonCreateLines.Location = new System.Drawing.Point(214, 82);
            this.buttonCreateLines.Name = "buttonCreateLines";
            this.buttonCreateLines.Size = new System.Drawing.Size(106, 23);
            this.buttonCreateLines.TabIndex = 2;
            this.buttonCreateLines.Text = "Create Lines";
            this.buttonCreateLines.UseVisualStyleBackColor = true;
            this.buttonCreateLines.Click += new System.EventHandler(this.buttonCreateLines_Click);
            // 
            // labelUnit
            // 
            this.labelUnit.AutoSize = true;
            this.labelUnit.Location = new System.Drawing.Point(295, 52);
            this.labelUnit.Name = "labelUnit";
            this.labelUnit.Size = new System.Drawing.Size(43, 13);
            this.labelUnit.TabIndex = 9;
            this.labelUnit.Text = "W/gpm";
            // 
            // groupBoxPumpStatus
            // 
            this.groupBoxPumpStatus.Controls.Add(this.radioButtonPumpOff);
            this.groupBoxPumpStatus.Controls.Add(this.radioButtonPumpOn);
            this.groupBoxPumpStatus.Location = new System.Drawing.Point(13, 121);
            this.groupBoxPumpStatus.Name = "groupBoxPumpStatus";
            this.groupBoxPumpStatus.Size = new System.Drawing.Size(336, 41);
            this.groupBoxPumpStatus.TabIndex = 8;
            this.groupBoxPumpStatus.TabStop = false;
            this.groupBoxPumpStatus.Text = "Pump Status";
            // 
            // radioButtonPumpOff
            // 
            this.radioButtonPumpOff.AutoSize = true;
            this.radioButtonPumpOff.Location = new System.Drawing.Point(261, 14);
            this.radioButtonPumpOff.Name = "radioButtonPumpOff";
            this.radioButtonPumpOff.Size = new System.Drawing.Size(69, 17);
            this.radioButtonPumpOff.TabIndex = 1;
            this.radioButtonPumpOff.TabStop = true;
            this.radioButtonPumpOff.Text = "Pump Off";
            this.radioButtonPumpOff.UseVisualStyleBackColor = true;
            // 
            // radioButtonPumpOn
            // 
            this.radioButtonPumpOn.AutoSize = true;
            this.radioButtonPumpOn.Checked = true;
            this.radioButtonPumpOn.Location = new System.Drawing.Point(6, 14);
            this.radioButtonPumpOn.Name = "radioButtonPumpOn";
            this.radioButtonPumpOn.Size = new System.Drawing.Size(69, 17);
            this.radioButtonPumpOn.TabIndex = 0;
            this.radioButtonPumpOn.TabStop = true;
            this.radioButtonPumpOn.Text = "Pump On";
            this.radioButtonPumpOn.UseVisualStyleBackColor = true;
            // 
            // buttonPumpPartLoadRatioCoefficients
            // 
            this.buttonPumpPartLoadRatioCoefficients.Location = new System.Drawing.Point(10, 82);
            this.buttonPumpPartLoadRatioCoefficients.Name = "buttonPumpPartLoadRatioCoefficients";
            this.buttonPumpPartLoadRatioCoefficients.Size = new System.Drawing.Size(180, 23);
            this.buttonPumpPartLoadRatioCoefficients.TabIndex = 7;
            this.buttonPumpPartLoadRatioCoefficients.Text = "Pump Part Load Ratio Coefficients";
            this.buttonPumpPartLoadRatioCoefficients.UseVisualStyleBackColor = true;
            this.buttonPumpPartLoadRatioCoefficients.Click += new System.EventHandler(this.buttonPumpPartLoadRatioCoefficients_Click);
            // 
            // textBoxElectricPowerPerUnitFlow
            // 
            this.textBoxElectricPowerPerUnitFlow.Location = new System.Drawing.Point(172, 45);
            this.textBoxElectricPowerPerUnitFlow.Name = "textBoxElectricPowerPerUnitFlow";
            this.textBoxElectricPowerPerUnitFlow.Size = new System.Drawing.Size(117, 20);
            this.textBoxElectricPowerPerUnitFlow.TabIndex = 4;
            // 
            // labelElectricPowerPerUnitFlow
            // 
            this.labelElectricPowerPerUnitFlow.AutoSize = true;
            this.labelElectricPowerPerUnitFlow.Location = new System.Drawing.Point(10, 48);
            this.labelElectricPowerPerUnitFlow.Name = "labelElectricPowerPerUnitFlow";
            this.labelElectricPowerPerUnitFlow.Size = new System.Drawing.Size(156, 13);
            this.labelElectricPowerPerUnitFlow.TabIndex = 3;
            this.labelElectricPowerPerUnitFlow.Text = "Electric Power Per Unit of Flow:";
            // 
            // comboBoxModellingMethod
            // 
            this.comboBoxModellingMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxModellingMethod.FormattingEnabled = true;
            this.comboBoxModellingMethod.Items.AddRange(new object[] {
            "Electric Power Per Unit of Flow",
            "Baseline Method"});
            this.comboBoxModellingMethod.Location = new System.Drawing.Point(172, 12);
            this.comboBoxModellingMethod.Name = "comboBoxModellingMethod";
            this.comboBoxModellingMethod.Size = new System.Drawing.Size(177, 21);
            this.comboBoxModellingMethod.TabIndex = 2;
            this.comboBoxModellingMethod.SelectedIndexChanged += new System.EventHandler(this.comboBoxModellingMethod_SelectedIndexChanged);
            // 
            // splitter1
            // 
            this.splitter1.Location = new System.Drawing.Point(3, 3);
            this.splitter1.Name = "splitter1";
            this.splitter1.Size = new System.Drawing.Size(3, 172);
            this.splitter1.TabIndex = 1;
            this.splitter1.TabStop = false;
            // 
            // labelModellingMethod
            // 
            this.labelModellingMethod.AutoSize = true;
            this.labelModellingMethod.Location = new System.Drawing.Point(7, 20);
            this.labelModellingMethod.Name = "labelModellingMethod";
            this.labelModellingMethod.Size = new System.Drawing.Size(94, 13);
            this.labelModellingMethod.TabIndex = 0;
            this.labelModellingMethod.Text = "Modelling Method:";
            // 
            // flowLayoutPanel1
            // 
            this.flowLayoutPanel1.Controls.Add(this.buttonApply);
            this.flowLayoutPanel1.Controls.Add(this.buttonCancel);
            this.flowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Right;
            this.flowLayoutPanel1.Location = new System.Drawing.Point(202, 267);
            this.flowLayoutPanel1.Name = "flowLayoutPanel1";
            this.flowLayoutPanel1.Size = new System.Drawing.Size(165, 31);
            this.flowLayoutPanel1.TabIndex = 2;
            // 
            // buttonApply
            // 
            this.buttonApply.Location = new System.Drawing.Point(3, 3);
            this.buttonApply.Name = "buttonApply";
            this.buttonApply.Size = new System.Drawing.Size(75, 23);
            this.buttonApply.TabIndex = 0;
            this.buttonApply.Text = "Apply";
            this.buttonApply.UseVisualStyleBackColor = true;
            this.buttonApply.Click += new System.EventHandler(this.buttonApply_Click);
            // 
            // buttonCancel
            // 
            this.buttonCancel.Location = new System.Drawing.Point(84, 3);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(75, 23);
            this.buttonCancel.TabIndex = 1;
            this.buttonCancel.Text = "Cancel";
            this.buttonCancel.UseVisualStyleBackColor = true;
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // PumpEditorView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(370, 300);
            this.ControlBox = false;
            this.Controls.Add(this.tableLayoutPanel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D;
            this.Name = "PumpEditorView";
            this.Text = "Pump Editor";
            this.tableLayoutPanel1.ResumeLayout(false);
            this.groupBoxPumpName.ResumeLayout(false);
            this.groupBoxPumpName.PerformLayout();
            this.tabControlGeneral.ResumeLayout(false);
            this.tabPageGeneral.ResumeLayout(false);
            this.tabPageGeneral.PerformLayout();
            this.groupBoxPumpStatus.ResumeLayout(false);
            this.groupBoxPumpStatus.PerformLayout();
            this.flowLayoutPanel1.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.TableLayoutPanel tableLayoutPanel1;
        private System.Windows.Forms.GroupBox groupBoxPumpName;
        private System.Windows.Forms.Button buttonRename;
        private System.Windows.Forms.TextBox textBoxPumpName;
        private System.Windows.Forms.Label labelPumpName;
        private System.Windows.Forms.TabControl tabControlGeneral;
        private System.Windows.Forms.TabPage tabPageGeneral;
        private System.Windows.Forms.TextBox textBoxElectricPowerPerUnitFlow;
        private System.Windows.Forms.Label labelElectricPowerPerUnitFlow;
        private System.Windows.Forms.ComboBox comboBoxModellingMethod;
        private System.Windows.Forms.Splitter splitter1;
        private System.Windows.Forms.Label labelModellingMethod;
        private System.Windows.Forms.GroupBox groupBoxPumpStatus;
        private System.Windows.Forms.RadioButton radioButtonPumpOff;
        private System.Windows.Forms.RadioButton radioButtonPumpOn;
        private System.Windows.Forms.Button buttonPumpPartLoadRatioCoefficients;
        private System.Windows.Forms.FlowLayoutPanel flowLayoutPanel1;
        private System.Windows.Forms.Button buttonApply;
        private System.Windows.Forms.Button buttonCancel;
        private System.Windows.Forms.Label labelUnit;
        private System.Windows.Forms.Button buttonCreateLines;
    }
}
