using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Forms.Views
{
    public partial class SensorEditorView : ViewBase
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private IContainer components = null;
        private GroupBox unitGroupBox;
        private ComboBox unitComboBox;
        private GroupBox locationGroupBox;
        private Label startZLabel;
        private Label startYLabel;
        private Label startXLabel;
        private TableLayoutPanel tableLayoutPanel1;
        private TrackBar startXTrackBar;
        private TrackBar startYTrackBar;
        private TrackBar startZTrackBar;
        private NumericUpDown startZNumericUpDown;
        private NumericUpDown startYNumericUpDown;
        private NumericUpDown startXNumericUpDown;
        private Button applyButton;
        private Button cancelButton;
        private Label label1;
        private TextBox textBoxSensorName;
        private Button buttonRename;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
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
            this.buttonRename = new System.Windows.Forms.Button();
            this.textBoxSensorName = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.cancelButton = new System.Windows.Forms.Button();
            this.applyButton = new System.Windows.Forms.Button();
            this.locationGroupBox = new System.Windows.Forms.GroupBox();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.startZNumericUpDown = new System.Windows.Forms.NumericUpDown();
            this.startYNumericUpDown = new System.Windows.Forms.NumericUpDown();
            this.startZLabel = new System.Windows.Forms.Label();
            this.startYLabel = new System.Windows.Forms.Label();
            this.startXLabel = new System.Windows.Forms.Label();
            this.startXTrackBar = new System.Windows.Forms.TrackBar();
            this.startYTrackBar = new System.Windows.Forms.TrackBar();
            this.startZTrackBar = new System.Windows.Forms.TrackBar();
            this.startXNumericUpDown = new System.Windows.Forms.NumericUpDown();
            this.unitGroupBox = new System.Windows.Forms.GroupBox();
            this.unitComboBox = new System.Windows.Forms.ComboBox();
            this.locationGroupBox.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.startZNumericUpDown)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.startYNumericUpDown)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.startXTrackBar)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.startYTrackBar)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.startZTrackBar)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.startXNumericUpDown)).BeginInit();
            this.unitGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // buttonRename
            // 
            this.buttonRename.Location = new System.Drawing.Point(254, 7);
            this.buttonRename.Name = "buttonRename";
            this.buttonRename.Size = new System.Drawing.Size(75, 23);
            this.buttonRename.TabIndex = 21;
            this.buttonRename.Text = "Rename";
            this.buttonRename.UseVisualStyleBackColor = true;
            this.buttonRename.Click += new System.EventHandler(this.buttonRename_Click);
            // 
            // textBoxSensorName
            // 
            this.textBoxSensorName.Location = new System.Drawing.Point(81, 10);
            this.textBoxSensorName.Name = "textBoxSensorName";
            this.textBoxSensorName.Size = new System.Drawing.Size(167, 20);
            this.textBoxSensorName.TabIndex = 20;
            this.textBoxSensorName.Validating += new System.ComponentModel.CancelEventHandler(this.textBoxSensorName_Validating);
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(4, 13);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(80, 13);
            this.label1.TabIndex = 19;
            this.label1.Text = "Sensor Name : ";
            // 
            // cancelButton
            // 
            this.cancelButton.Location = new System.Drawing.Point(254, 228);
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.Size = new System.Drawing.Size(75, 23);
            this.cancelButton.TabIndex = 18;
            this.cancelButton.Text = "Cancel";
            this.cancelButton.UseVisualStyleBackColor = true;
            this.cancelButton.Click += new System.EventHandler(this.cancelButton_Click);
            // 
            // applyButton
            // 
            this.applyButton.Location = new System.Drawing.Point(174, 228);
            this.applyButton.Name = "applyButton";
            this.applyButton.Size = new System.Drawing.Size(75, 23);
            this.applyButton.TabIndex = 17;
            this.applyButton.Text = "Apply";
            this.applyButton.UseVisualStyleBackColor = true;
            this.applyButton.Click += new System.EventHandler(this.applyButton_Click);
            // 
            // locationGroupBox
            // 
            this.locationGroupBox.Controls.Add(this.tableLayoutPanel1);
            this.locationGroupBox.Location = new System.Drawing.Point(4, 96);
            this.locationGroupBox.Name = "locationGroupBox";
            this.locationGroupBox.Size = new System.Drawing.Size(325, 126);
            this.locationGroupBox.TabIndex = 16;
            this.locationGroupBox.TabStop = false;
            this.locationGroupBox.Text = "Location";
            // 
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 3;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 28.5F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 71.5F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 111F));
            this.tableLayoutPanel1.Controls.Add(this.startZNumericUpDown, 2, 2);
            this.tableLayoutPanel1.Controls.Add(this.startYNumericUpDown, 2, 1);
            this.tableLayoutPanel1.Controls.Add(this.startZLabel, 0, 2);
            this.tableLayoutPanel1.Controls.Add(this.startYLabel, 0, 1);
            this.tableLayoutPanel1.Controls.Add(this.startXLabel, 0, 0);
            this.tableLayoutPanel1.Controls.Add(this.startXTrackBar, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.startYTrackBar, 1, 1);
            this.tableLayoutPanel1.Controls.Add(this.startZTrackBar, 1, 2);
            this.tableLayoutPanel1.Controls.Add(this.startXNumericUpDown, 2, 0);
            this.tableLayoutPanel1.Location = new System.Drawing.Point(8, 19);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 3;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 49.23077F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.76923F));
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(311, 96);
            this.tableLayoutPanel1.TabIndex = 0;
            // 
            // startZNumericUpDown
            // 
            this.startZNumericUpDown.DecimalPlaces = 3;
            this.startZNumericUpDown.Dock = System.Windows.Forms.DockStyle.Fill;
            this.startZNumericUpDown.Location = new System.Drawing.Point(203, 68);
            this.startZNumericUpDown.Maximum = new decimal(new int[] {
            10000,
            0,
            0,
            0});
            this.startZNumericUpDown.Name = "startZNumericUpDown";
            this.startZNumericUpDown.Size = new System.Drawing.Size(105, 20);
            this.startZNumericUpDown.TabIndex = 8;
            this.startZNumericUpDown.ValueChanged += new System.EventHandler(this.startZNumericUpDown_ValueChanged);
            // 
            // startYNumericUpDown
            // 
            this.startYNumericUpDown.DecimalPlaces = 3;
            this.startYNumericUpDown.Dock = System.Windows.Forms.DockStyle.Fill;
            this.startYNumericUpDown.Location = new System.Drawing.Point(203, 35);
            this.startYNumericUpDown.Maximum = new decimal(new int[] {
            10000,
            0,
            0,
            0});
            this.startYNumericUpDown.Minimum = new decimal(new int[] {
            4572,
            0,
            0,
            -2147221504});
            this.startYNumericUpDown.Name = "startYNumericUpDown";
            this.startYNumericUpDown.Size = new System.Drawing.Size(105, 20);
            this.startYNumericUpDown.TabIndex = 7;
            this.startYNumericUpDown.ValueChanged += new System.EventHandler(this.startYNumericUpDown_ValueChanged);
            // 
            // startZLabel
            // 
            this.startZLabel.AutoSize = true;
            this.startZLabel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.startZLabel.Location = new System.Drawing.Point(3, 65);
            this.startZLabel.Name = "startZLabel";
            this.startZLabel.Size = new System.Drawing.Size(51, 31);
            this.startZLabel.TabIndex = 2;
            this.startZLabel.Text = "Start (Z) :";
            this.startZLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // startYLabel
            // 
            this.startYLabel.AutoSize = true;
            this.startYLabel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.startYLabel.Location = new System.Drawing.Point(3, 32);
            this.startYLabel.Name = "startYLabel";
            this.startYLabel.Size = new System.Drawing.Size(51, 33);
            this.startYLabel.TabIndex = 1;
            this.startYLabel.Text = "Start (Y) :";
            this.startYLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // startXLabel
            // 
            this.startXLabel.AutoSize = true;
            this.startXLabel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.startXLabel.Location = new System.Drawing.Point(3, 0);
            this.startXLabel.Name = "startXLabel";
            this.startXLabel.Size = new System.Drawing.Size(51, 32);
            this.startXLabel.TabIndex = 0;
            this.startXLabel.Text = "Start (X) :";
            this.startXLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // startXTrackBar
            // 
            this.startXTrackBar.Dock = System.Windows.Forms.DockStyle.Fill;
            this.startXTrackBar.Location = new System.Drawing.Point(60, 3);
            this.startXTrackBar.Maximum = 10000;
            this.startXTrackBar.Name = "startXTrackBar";
            this.startXTrackBar.Size = new System.Drawing.Size(137, 26);
            this.startXTrackBar.TabIndex = 3;
            this.startXTrackBar.TickFrequency = 2;
            this.startXTrackBar.TickStyle = System.Windows.Forms.TickStyle.None;
            this.startXTrackBar.ValueChanged += new System.EventHandler(this.startXTrackBar_ValueChanged);
            // 
            // startYTrackBar
            // 
            this.startYTrackBar.Dock = System.Windows.Forms.DockStyle.Fill;
            this.startYTrackBar.Location = new System.Drawing.Point(60, 35);
            this.startYTrackBar.Maximum = 10000;
            this.startYTrackBar.Name = "startYTrackBar";
            this.startYTrackBar.Size = new System.Drawing.Size(137, 27);
            this.startYTrackBar.TabIndex = 4;
            this.startYTrackBar.TickFrequency = 2;
            this.startYTrackBar.TickStyle = System.Windows.Forms.TickStyle.None;
            this.startYTrackBar.ValueChanged += new System.EventHandler(this.startYTrackBar_ValueChanged);
            // 
            // startZTrackBar
            // 
            this.startZTrackBar.Dock = System.Windows.Forms.DockStyle.Fill;
            this.startZTrackBar.Location = new System.Drawing.Point(60, 68);
            this.startZTrackBar.Maximum = 10000;
            this.startZTrackBar.Name = "startZTrackBar";
            this.startZTrackBar.Size = new System.Drawing.Size(137, 25);
            this.startZTrackBar.TabIndex = 5;
            this.startZTrackBar.TickFrequency = 2;
            this.startZTrackBar.TickStyle = System.Windows.Forms.TickStyle.None;
            this.startZTrackBar.ValueChanged += new System.EventHandler(this.startZTrackBar_ValueChanged);
            // 
            // startXNumericUpDown
            // 
            this.startXNumericUpDown.DecimalPlaces = 3;
            this.startXNumericUpDown.Dock = System.Windows.Forms.DockStyle.Fill;
            this.startXNumericUpDown.Location = new System.Drawing.Point(203, 3);
            this.startXNumericUpDown.Maximum = new decimal(new int[] {
            10000,
            0,
            0,
            0});
            this.startXNumericUpDown.Name = "startXNumericUpDown";
            this.startXNumericUpDown.Size = new System.Drawing.Size(105, 20);
            this.startXNumericUpDown.TabIndex = 6;
            this.startXNumericUpDown.ValueChanged += new System.EventHandler(this.startXNumericUpDown_ValueChanged);
            // 
            // unitGroupBox
            // 
            this.unitGroupBox.Controls.Add(this.unitComboBox);
            this.unitGroupBox.Location = new System.Drawing.Point(4, 37);
            this.unitGroupBox.Name = "unitGroupBox";
            this.unitGroupBox.Size = new System.Drawing.Size(325, 53);
            this.unitGroupBox.TabIndex = 15;
            this.unitGroupBox.TabStop = false;
            this.unitGroupBox.Text = "Unit";
            // 
            // unitComboBox
            // 
            this.unitComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.unitComboBox.FormattingEnabled = true;
            this.unitComboBox.Items.AddRange(new object[] {
            "m",
            "cm",
            "mm",
            "ft",
            "in",
            "U"});
            this.unitComboBox.Location = new System.Drawing.Point(6, 19);
            this.unitComboBox.Name = "unitComboBox";
            this.unitComboBox.Size = new System.Drawing.Size(126, 21);
            this.unitComboBox.TabIndex = 3;
            this.unitComboBox.SelectedIndexChanged += new System.EventHandler(this.unitComboBox_SelectedIndexChanged);
            // 
            // SensorEditorView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(333, 256);
            this.Controls.Add(this.buttonRename);
            this.Controls.Add(this.textBoxSensorName);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.cancelButton);
            this.Controls.Add(this.applyButton);
            this.Controls.Add(this.locationGroupBox);
            this.Controls.Add(this.unitGroupBox);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "SensorEditorView";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Text = "Sensor Editor";
            this.locationGroupBox.ResumeLayout(false);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.startZNumericUpDown)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.startYNumericUpDown)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.startXTrackBar)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.startYTrackBar)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.startZTrackBar)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.startXNumericUpDown)).EndInit();
            this.unitGroupBox.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion


    }
}
