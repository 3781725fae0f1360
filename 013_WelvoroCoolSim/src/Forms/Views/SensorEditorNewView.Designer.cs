using System;

namespace Welvoro.CoolSim.Forms.Views
{
    public partial class SensorEditorNewView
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
            this.CloseButton = new System.Windows.Forms.Button();
            this.LocationGroupBox = new System.Windows.Forms.GroupBox();
            this.StartZtextBox = new System.Windows.Forms.TextBox();
            this.StartYtextBox = new System.Windows.Forms.TextBox();
            this.StartXtextBox = new System.Windows.Forms.TextBox();
            this.StartZtrackBar = new System.Windows.Forms.TrackBar();
            this.StartYtrackBar = new System.Windows.Forms.TrackBar();
            this.StartXtrackBar = new System.Windows.Forms.TrackBar();
            this.StartZUnitcomboBox = new System.Windows.Forms.ComboBox();
            this.StartYUnitcomboBox = new System.Windows.Forms.ComboBox();
            this.StartXUnitcomboBox = new System.Windows.Forms.ComboBox();
            this.StartZ = new System.Windows.Forms.Label();
            this.StartY = new System.Windows.Forms.Label();
            this.StartX = new System.Windows.Forms.Label();
            this.RenameButton = new System.Windows.Forms.Button();
            this.SensorNameTextBox = new System.Windows.Forms.TextBox();
            this.SensorNameLabel = new System.Windows.Forms.Label();
            this.OKbutton = new System.Windows.Forms.Button();
            this.LocationGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.StartZtrackBar)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.StartYtrackBar)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.StartXtrackBar)).BeginInit();
            this.SuspendLayout();
            // 
            // CloseButton
            // 
            this.CloseButton.Location = new System.Drawing.Point(320, 224);
            this.CloseButton.Name = "CloseButton";
            this.CloseButton.Size = new System.Drawing.Size(75, 23);
            this.CloseButton.TabIndex = 4;
            this.CloseButton.Text = "Close";
            this.CloseButton.UseVisualStyleBackColor = true;
            this.CloseButton.Click += new System.EventHandler(this.CloseButton_Click);
            // 
            // LocationGroupBox
            // 
            this.LocationGroupBox.Controls.Add(this.StartZtextBox);
            this.LocationGroupBox.Controls.Add(this.StartYtextBox);
            this.LocationGroupBox.Controls.Add(this.StartXtextBox);
            this.LocationGroupBox.Controls.Add(this.StartZtrackBar);
            this.LocationGroupBox.Controls.Add(this.StartYtrackBar);
            this.LocationGroupBox.Controls.Add(this.StartXtrackBar);
            this.LocationGroupBox.Controls.Add(this.StartZUnitcomboBox);
            this.LocationGroupBox.Controls.Add(this.StartYUnitcomboBox);
            this.LocationGroupBox.Controls.Add(this.StartXUnitcomboBox);
            this.LocationGroupBox.Controls.Add(this.StartZ);
            this.LocationGroupBox.Controls.Add(this.StartY);
            this.LocationGroupBox.Controls.Add(this.StartX);
            this.LocationGroupBox.Location = new System.Drawing.Point(7, 34);
            this.LocationGroupBox.Name = "LocationGroupBox";
            this.LocationGroupBox.Size = new System.Drawing.Size(396, 184);
            this.LocationGroupBox.TabIndex = 3;
            this.LocationGroupBox.TabStop = false;
            this.LocationGroupBox.Text = "Position";
            // 
            // StartZtextBox
            // 
            this.StartZtextBox.Location = new System.Drawing.Point(259, 134);
            this.StartZtextBox.Name = "StartZtextBox";
            this.StartZtextBox.Size = new System.Drawing.Size(66, 20);
            this.StartZtextBox.TabIndex = 17;
            this.StartZtextBox.TabStop = false;
            this.StartZtextBox.TextChanged += new System.EventHandler(this.StartZtextBox_TextChanged);
            // 
            // StartYtextBox
            // 
            this.StartYtextBox.Location = new System.Drawing.Point(259, 82);
            this.StartYtextBox.Name = "StartYtextBox";
            this.StartYtextBox.Size = new System.Drawing.Size(66, 20);
            this.StartYtextBox.TabIndex = 16;
            this.StartYtextBox.TextChanged += new System.EventHandler(this.StartYtextBox_TextChanged);
            // 
            // StartXtextBox
            // 
            this.StartXtextBox.Location = new System.Drawing.Point(261, 26);
            this.StartXtextBox.Name = "StartXtextBox";
            this.StartXtextBox.Size = new System.Drawing.Size(66, 20);
            this.StartXtextBox.TabIndex = 15;
            this.StartXtextBox.TextChanged += new System.EventHandler(this.StartXtextBox_TextChanged);
            // 
            // StartZtrackBar
            // 
            this.StartZtrackBar.Location = new System.Drawing.Point(61, 133);
            this.StartZtrackBar.Name = "StartZtrackBar";
            this.StartZtrackBar.Size = new System.Drawing.Size(192, 45);
            this.StartZtrackBar.TabIndex = 14;
            this.StartZtrackBar.Scroll += new System.EventHandler(this.StartZtrackBar_Scroll);
            // 
            // StartYtrackBar
            // 
            this.StartYtrackBar.Location = new System.Drawing.Point(61, 79);
            this.StartYtrackBar.Name = "StartYtrackBar";
            this.StartYtrackBar.Size = new System.Drawing.Size(192, 45);
            this.StartYtrackBar.TabIndex = 13;
            this.StartYtrackBar.Scroll += new System.EventHandler(this.StartYtrackBar_Scroll);
            // 
            // StartXtrackBar
            // 
            this.StartXtrackBar.Location = new System.Drawing.Point(61, 24);
            this.StartXtrackBar.Name = "StartXtrackBar";
            this.StartXtrackBar.Size = new System.Drawing.Size(192, 45);
            this.StartXtrackBar.TabIndex = 12;
            this.StartXtrackBar.Scroll += new System.EventHandler(this.StartXtrackBar_Scroll);
            // 
            // StartZUnitcomboBox
            // 
            this.StartZUnitcomboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.StartZUnitcomboBox.FormattingEnabled = true;
            this.StartZUnitcomboBox.Items.AddRange(new object[] {
            "m",
            "cm",
            "ft",
            "in",
            "mm",
            "U"});
            this.StartZUnitcomboBox.Location = new System.Drawing.Point(340, 134);
            this.StartZUnitcomboBox.Name = "StartZUnitcomboBox";
            this.StartZUnitcomboBox.Size = new System.Drawing.Size(50, 21);
            this.StartZUnitcomboBox.TabIndex = 11;
            this.StartZUnitcomboBox.TabStop = false;
            this.StartZUnitcomboBox.SelectedIndexChanged += new System.EventHandler(this.StartZUnitcomboBox_SelectedIndexChanged);
            // 
            // StartYUnitcomboBox
            // 
            this.StartYUnitcomboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.StartYUnitcomboBox.FormattingEnabled = true;
            this.StartYUnitcomboBox.Items.AddRange(new object[] {
            "m",
            "cm",
            "ft",
            "in",
            "mm",
            "U"});
            this.StartYUnitcomboBox.Location = new System.Drawing.Point(340, 82);
            this.StartYUnitcomboBox.Name = "StartYUnitcomboBox";
            this.StartYUnitcomboBox.Size = new System.Drawing.Size(50, 21);
            this.StartYUnitcomboBox.TabIndex = 10;
            this.StartYUnitcomboBox.TabStop = false;
            this.StartYUnitcomboBox.SelectedIndexChanged += new System.EventHandler(this.StartYUnitcomboBox_SelectedIndexChanged);
            // 
            // StartXUnitcomboBox
            // 
            this.StartXUnitcomboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.StartXUnitcomboBox.FormattingEnabled = true;
            this.StartXUnitcomboBox.Items.AddRange(new object[] {
            "m",
            "cm",
            "ft",
            "in",
            "mm",
            "U"});
            this.StartXUnitcomboBox.Location = new System.Drawing.Point(341, 25);
            this.StartXUnitcomboBox.Name = "StartXUnitcomboBox";
            this.StartXUnitcomboBox.Size = new System.Drawing.Size(50, 21);
            this.StartXUnitcomboBox.TabIndex = 9;
            this.StartXUnitcomboBox.TabStop = false;
            this.StartXUnitcomboBox.SelectedIndexChanged += new System.EventHandler(this.StartXUnitcomboBox_SelectedIndexChanged);
            // 
            // StartZ
            // 
            this.StartZ.AutoSize = true;
            this.StartZ.Location = new System.Drawing.Point(10, 139);
            this.StartZ.Name = "StartZ";
            this.StartZ.Size = new System.Drawing.Size(45, 13);
            this.StartZ.TabIndex = 2;
            this.StartZ.Text = "Start (Z)";
            // 
            // StartY
            // 
            this.StartY.AutoSize = true;
            this.StartY.Location = new System.Drawing.Point(10, 85);
            this.StartY.Name = "StartY";
            this.StartY.Size = new System.Drawing.Size(45, 13);
            this.StartY.TabIndex = 1;
            this.StartY.Text = "Start (Y)";
            // 
            // StartX
            // 
            this.StartX.AutoSize = true;
            this.StartX.Location = new System.Drawing.Point(10, 33);
            this.StartX.Name = "StartX";
            this.StartX.Size = new System.Drawing.Size(45, 13);
            this.StartX.TabIndex = 0;
            this.StartX.Text = "Start (X)";
            // 
            // RenameButton
            // 
            this.RenameButton.Location = new System.Drawing.Point(227, 6);
            this.RenameButton.Name = "RenameButton";
            this.RenameButton.Size = new System.Drawing.Size(75, 20);
            this.RenameButton.TabIndex = 2;
            this.RenameButton.Text = "Rename";
            this.RenameButton.UseVisualStyleBackColor = true;
            this.RenameButton.Click += new System.EventHandler(this.RenameButton_Click);
            // 
            // SensorNameTextBox
            // 
            this.SensorNameTextBox.Location = new System.Drawing.Point(98, 6);
            this.SensorNameTextBox.Name = "SensorNameTextBox";
            this.SensorNameTextBox.Size = new System.Drawing.Size(100, 20);
            this.SensorNameTextBox.TabIndex = 1;
            this.SensorNameTextBox.TabStop = false;
            // 
            // SensorNameLabel
            // 
            this.SensorNameLabel.AutoSize = true;
            this.SensorNameLabel.Location = new System.Drawing.Point(12, 9);
            this.SensorNameLabel.Name = "SensorNameLabel";
            this.SensorNameLabel.Size = new System.Drawing.Size(71, 13);
            this.SensorNameLabel.TabIndex = 0;
            this.SensorNameLabel.Text = "Sensor Name";
            // 
            // OKbutton
            // 
            this.OKbutton.Location = new System.Drawing.Point(227, 224);
            this.OKbutton.Name = "OKbutton";
            this.OKbutton.Size = new System.Drawing.Size(75, 23);
            this.OKbutton.TabIndex = 5;
            this.OKbutton.Text = "OK";
            this.OKbutton.UseVisualStyleBackColor = true;
            this.OKbutton.Click += new System.EventHandler(this.OKbutton_Click);
            // 
            // SensorEditorNewView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(407, 252);
            this.ControlBox = false;
            this.Controls.Add(this.OKbutton);
            this.Controls.Add(this.CloseButton);
            this.Controls.Add(this.LocationGroupBox);
            this.Controls.Add(this.RenameButton);
            this.Controls.Add(this.SensorNameTextBox);
            this.Controls.Add(this.SensorNameLabel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.ImeMode = System.Windows.Forms.ImeMode.Off;
            this.Name = "SensorEditorNewView";
            this.Text = "Sensor Editor";
            this.LocationGroupBox.ResumeLayout(false);
            this.LocationGroupBox.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.StartZtrackBar)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.StartYtrackBar)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.StartXtrackBar)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label SensorNameLabel;
        private System.Windows.Forms.TextBox SensorNameTextBox;
        private System.Windows.Forms.Button RenameButton;
        private System.Windows.Forms.GroupBox LocationGroupBox;
        private System.Windows.Forms.Label StartZ;
        private System.Windows.Forms.Label StartY;
        private System.Windows.Forms.Label StartX;
        private System.Windows.Forms.ComboBox StartZUnitcomboBox;
        private System.Windows.Forms.ComboBox StartYUnitcomboBox;
        private System.Windows.Forms.ComboBox StartXUnitcomboBox;
        private System.Windows.Forms.Button CloseButton;
        private System.Windows.Forms.TrackBar StartZtrackBar;
        private System.Windows.Forms.TrackBar StartYtrackBar;
        private System.Windows.Forms.TrackBar StartXtrackBar;
        private System.Windows.Forms.TextBox StartZtextBox;
        private System.Windows.Forms.TextBox StartYtextBox;
        private System.Windows.Forms.TextBox StartXtextBox;
        private System.Windows.Forms.Button OKbutton;
    }
}
