/*
 * Drives a live preview of a baffle rotation through the model's command channel.
 * HandleCommandEvent fills the plane label and angle with m_loading set, so filling the box is not
 * echoed back as an UpdateRotationAngle. Each angle the user changes is then sent, and the check
 * right after the send relies on the model's reply having already set the box. OK sets m_applied
 * before sending ApplyData, so the FormClosing handler sends RestoreData only when the dialog
 * closes any other way.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.CoolSim.Forms.Controllers;

namespace Welvoro.CoolSim.Forms.Views
{
    /// <summary>
    /// Rotates the selected baffle about its rotation edge. Each angle typed is sent to the model at
    /// once (UpdateRotationAngle), which shows the rotation and sends back the angle the baffle
    /// could take; OK keeps it (ApplyData), Cancel returns to the angle at load (RestoreData).
    /// </summary>
    public class BaffleRotationView : ViewBase
    {
        /// <summary>
        /// Set while code writes the angle box, so angleNumericUpDown_ValueChanged ignores those
        /// changes instead of sending them to the model.
        /// </summary>
        private bool m_loading;
        /// <summary>
        /// True only after OK; BaffleRotationView_FormClosing reads it to decide whether
        /// RestoreData is sent.
        /// </summary>
        private bool m_applied;

        public BaffleRotationView(ICommContext context)
            : base(context)
        {
            InitializeComponent();
        }

        #region Handle methods

        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            switch (args.CommandName)
            {
                case "UpdateAndShowDialog":
                    showData(args.Data);
                    // ShowDialog blocks here until the dialog closes, so the data has to be shown
                    // before it.
                    ShowDialog();
                    break;

                case "ReloadData":
                    showData(args.Data);
                    break;
            }
        }

        private void showData(Dictionary<string, object> data)
        {
            m_loading = true;
            try
            {
                if (data.ContainsKey("BafflePlane"))
                {
                    planeValueLabel.Text = data["BafflePlane"] as string;
                }
                // Only a boxed int is taken; a missing key or any other type leaves the angle box
                // as it was.
                if (data.ContainsKey("RotationAngle") && data["RotationAngle"] is int)
                {
                    int angle = (int)data["RotationAngle"];
                    // Clamped to the box's -180 to 180 range because setting NumericUpDown.Value
                    // outside Minimum and Maximum throws; for example, 270 shows as 180 and -200
                    // as -180.
                    angleNumericUpDown.Value = Math.Max(angleNumericUpDown.Minimum, Math.Min(angleNumericUpDown.Maximum, angle));
                }
            }
            finally
            {
                // Clearing the flag in finally means later user edits still reach the model even
                // if filling the fields throws.
                m_loading = false;
            }
        }

        #endregion

        #region Event handlers

        private void angleNumericUpDown_ValueChanged(object sender, EventArgs e)
        {
            if (m_loading)
            {
                return;
            }
            int requested = (int)angleNumericUpDown.Value;
            FireViewPropertyChanged(this, CreateCommandEventArgs("UpdateRotationAngle", new Dictionary<string, object>() { { "RotationAngle", requested } }));
            // The model sends back the angle the baffle took; a different one means the rotation
            // was refused.
            if ((int)angleNumericUpDown.Value != requested)
            {
                MessageBox.Show(this, "The baffle can not be rotated to " + requested + "°: it would leave the room.", "Baffle Rotation", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void resetButton_Click(object sender, EventArgs e)
        {
            // ResetData goes to the model first. The box is then set to 0 under m_loading so the
            // reset does not also send an UpdateRotationAngle of 0.
            FireViewPropertyChanged(this, CreateCommandEventArgs("ResetData", null));
            m_loading = true;
            angleNumericUpDown.Value = 0;
            m_loading = false;
        }

        private void okButton_Click(object sender, EventArgs e)
        {
            // Must be set before Close, whose FormClosing handler would otherwise send RestoreData
            // right after ApplyData.
            m_applied = true;
            FireViewPropertyChanged(this, CreateCommandEventArgs("ApplyData", null));
            Close();
        }

        private void cancelButton_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void BaffleRotationView_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Any close but OK rolls the model back, including Cancel, Esc through CancelButton
            // and the title-bar close box.
            if (!m_applied)
            {
                FireViewPropertyChanged(this, CreateCommandEventArgs("RestoreData", null));
            }
        }

        #endregion

        #region Designer

        private Label planeLabel;
        private Label planeValueLabel;
        private Label angleLabel;
        private NumericUpDown angleNumericUpDown;
        private Button resetButton;
        private Button okButton;
        private Button cancelButton;

        private void InitializeComponent()
        {
            this.planeLabel = new Label();
            this.planeValueLabel = new Label();
            this.angleLabel = new Label();
            this.angleNumericUpDown = new NumericUpDown();
            this.resetButton = new Button();
            this.okButton = new Button();
            this.cancelButton = new Button();
            ((ISupportInitialize)this.angleNumericUpDown).BeginInit();
            this.SuspendLayout();
            // 
            // planeLabel
            // 
            this.planeLabel.AutoSize = true;
            this.planeLabel.Location = new System.Drawing.Point(12, 15);
            this.planeLabel.Name = "planeLabel";
            this.planeLabel.Text = "Plane:";
            // 
            // planeValueLabel
            // 
            this.planeValueLabel.AutoSize = true;
            this.planeValueLabel.Location = new System.Drawing.Point(130, 15);
            this.planeValueLabel.Name = "planeValueLabel";
            // 
            // angleLabel
            // 
            this.angleLabel.AutoSize = true;
            this.angleLabel.Location = new System.Drawing.Point(12, 45);
            this.angleLabel.Name = "angleLabel";
            this.angleLabel.Text = "Rotation angle (°):";
            // 
            // angleNumericUpDown
            // 
            this.angleNumericUpDown.Location = new System.Drawing.Point(130, 43);
            this.angleNumericUpDown.Minimum = -180;
            this.angleNumericUpDown.Maximum = 180;
            this.angleNumericUpDown.Name = "angleNumericUpDown";
            this.angleNumericUpDown.Size = new System.Drawing.Size(80, 20);
            this.angleNumericUpDown.TabIndex = 0;
            this.angleNumericUpDown.ValueChanged += new EventHandler(this.angleNumericUpDown_ValueChanged);
            // 
            // resetButton
            // 
            this.resetButton.Location = new System.Drawing.Point(12, 80);
            this.resetButton.Name = "resetButton";
            this.resetButton.Size = new System.Drawing.Size(75, 23);
            this.resetButton.TabIndex = 1;
            this.resetButton.Text = "Reset";
            this.resetButton.Click += new EventHandler(this.resetButton_Click);
            // 
            // okButton
            // 
            this.okButton.Location = new System.Drawing.Point(116, 80);
            this.okButton.Name = "okButton";
            this.okButton.Size = new System.Drawing.Size(75, 23);
            this.okButton.TabIndex = 2;
            this.okButton.Text = "OK";
            this.okButton.Click += new EventHandler(this.okButton_Click);
            // 
            // cancelButton
            // 
            this.cancelButton.Location = new System.Drawing.Point(197, 80);
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.Size = new System.Drawing.Size(75, 23);
            this.cancelButton.TabIndex = 3;
            this.cancelButton.Text = "Cancel";
            this.cancelButton.Click += new EventHandler(this.cancelButton_Click);
            // 
            // BaffleRotationView
            // 
            this.AcceptButton = this.okButton;
            this.CancelButton = this.cancelButton;
            this.ClientSize = new System.Drawing.Size(284, 115);
            this.Controls.Add(this.planeLabel);
            this.Controls.Add(this.planeValueLabel);
            this.Controls.Add(this.angleLabel);
            this.Controls.Add(this.angleNumericUpDown);
            this.Controls.Add(this.resetButton);
            this.Controls.Add(this.okButton);
            this.Controls.Add(this.cancelButton);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "BaffleRotationView";
            this.ShowInTaskbar = false;
            this.Text = "Baffle Rotation";
            this.FormClosing += new FormClosingEventHandler(this.BaffleRotationView_FormClosing);
            ((ISupportInitialize)this.angleNumericUpDown).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
