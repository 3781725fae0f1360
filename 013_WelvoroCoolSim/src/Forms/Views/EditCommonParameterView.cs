using System.Data;
using System.Windows.Forms;

using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;

using Welvoro.Comm.Gui.UtilityControls;

namespace Welvoro.CoolSim.Forms.Views
{
    /// <summary>
    /// EditCommonParameterView allows users to edit a common parameter value.
    /// </summary>
    public class EditCommonParameterView : ViewBase
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="EditCommonParameterView"/> class.
        /// </summary>
        /// <param name="context">The context.</param>
        public EditCommonParameterView(ICommContext context) : base(context)
        {
            InitializeComponent();
        }

        #region Command Handlers

        /// <summary>
        /// Handles the command event.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="args">The <see cref="CommandEventArgs"/> instance containing the event data.</param>
        public override void HandleCommandEvent(Welvoro.CoolSim.Forms.Controllers.IModel sender, CommandEventArgs args)
        {
            // Command names not listed below are ignored.
            switch (args.CommandName)
            {
                case @"UploadAndShowDialog":
                    // Null Data reaches ContainsKey and throws there.
                    updateAndShowDialog(args.Data);
                    break;

                case @"ReloadData":
                    reloadData(args.Data);
                    break;

                case @"Invalid":
                    invalid();
                    break;

                case @"Close":
                    closeView();
                    break;
            }
        }

        /// <summary>
        /// Updates the view and shows the dialog.
        /// </summary>
        /// <param name="data">The data.</param>
        private void updateAndShowDialog(System.Collections.Generic.Dictionary<string, object> data)
        {
            // The dialog opens only when the data carries a string "ParameterLable". Otherwise the
            // request is silently ignored.
            if (data.ContainsKey("ParameterLable") && data["ParameterLable"] is string)
            {
                labelParameter.Text = data["ParameterLable"] as string;
                if(labelParameter.Text == "Name")
                {
                    // For the "Name" label the data must also hold a non-null "ParameterName", or
                    // the indexer or ToString throws. For other labels the text box keeps its
                    // current contents.
                    textBoxParameter.Text = data["ParameterName"].ToString();
                }
                // ShowDialog blocks the caller until the form closes. Invalid and Close commands
                // arriving meanwhile are handled while the form is still shown.
                this.ShowDialog();
            }
        }

        /// <summary>
        /// Only warns. The dialog stays open so the entry can be corrected and applied again.
        /// </summary>
        private void invalid()
        {
            DaylightMessageBox.Show(@"Some values aren't valid." + "\n" + @"Check the entries, then try again.",
                @"CoolSim",
                MessageBoxButtons.OK,
                MessageBoxIcon.Exclamation);
        }

        /// <summary>
        /// Closes the view.
        /// </summary>
        private void closeView()
        {
            this.Close();
        }

        /// <summary>
        /// Reloads the data.
        /// </summary>
        /// <param name="data">The data.</param>
        private void reloadData(System.Collections.Generic.Dictionary<string, object> data)
        {
            // Both keys must be present, with a string name and a double value. Otherwise nothing
            // happens.
            if (!data.ContainsKey("ReloadedParameterName") || !(data["ReloadedParameterName"] is string) ||
                !data.ContainsKey("ReloadedParameterValue") || !(data["ReloadedParameterValue"] is double))
                return;
            try
            {
                System.Convert.ToDouble(data["ReloadedParameterValue"]);
            }
            catch { }
        }
        #endregion // Command Handlers

        #region Events
        /// <summary>
        /// Handles the Click event of the buttonApply control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
        private void buttonApply_Click(object sender, System.EventArgs e)
        {
            if (labelParameter.Text == "Name")
            {
                // The text box is rewritten before it is read, so the value sent equals the text
                // the user now sees.
                textBoxParameter.Text = paraAllignedName(textBoxParameter.Text);
            }
            string labelName = labelParameter.Text;
            string paraValue = textBoxParameter.Text;
            System.Collections.Generic.Dictionary<string, object> data = new System.Collections.Generic.Dictionary<string, object>
            {
                { "ParameterLable", labelName},
                { "ParameterValue", paraValue},
            };
            // The key keeps the spelling "ParameterLable" used by the incoming data.
            CommandEventArgs cmdArgs = this.CreateCommandEventArgs(@"ApplyData", data);
            // Apply does not close the form. It closes only on the Close command or Cancel.
            this.FireViewPropertyChanged(this, cmdArgs); // notify our controller
        }

        /// <summary>
        /// Handles the Click event of the buttonCancel control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="EventArgs"/> instance containing the event data.</param>
        private void buttonCancel_Click(object sender, System.EventArgs e)
        {
            closeView();
        }
        #endregion // Events

        #region Protected/Private

        /// <summary>
        /// Releases the unmanaged resources used by the <see cref="System.Windows.Forms.Control"/> and its child controls and optionally releases the managed resources.
        /// </summary>
        /// <param name="disposing">true to release both managed and unmanaged resources; false to release only unmanaged resources.</param>
        protected override void Dispose(bool disposing)
        {
            // components is never assigned in InitializeComponent, so it can be null here.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion // Protected/Private

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.labelParameter = new System.Windows.Forms.Label();
            this.groupBoxParameter = new System.Windows.Forms.GroupBox();
            this.textBoxParameter = new System.Windows.Forms.TextBox();
            this.buttonApply = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.groupBoxParameter.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelParameter
            // 
            this.labelParameter.AutoSize = true;
            this.labelParameter.Location = new System.Drawing.Point(18, 21);
            this.labelParameter.Name = "labelParameter";
            this.labelParameter.Size = new System.Drawing.Size(77, 13);
            this.labelParameter.TabIndex = 0;
            this.labelParameter.Text = "labelParameter";
            // 
            // groupBoxParameter
            // 
            this.groupBoxParameter.Controls.Add(this.textBoxParameter);
            this.groupBoxParameter.Controls.Add(this.labelParameter);
            this.groupBoxParameter.Location = new System.Drawing.Point(4, -2);
            this.groupBoxParameter.Name = "groupBoxParameter";
            this.groupBoxParameter.Size = new System.Drawing.Size(326, 52);
            this.groupBoxParameter.TabIndex = 1;
            this.groupBoxParameter.TabStop = false;
            // 
            // textBoxParameter
            // 
            this.textBoxParameter.Location = new System.Drawing.Point(176, 18);
            this.textBoxParameter.Name = "textBoxParameter";
            this.textBoxParameter.Size = new System.Drawing.Size(135, 20);
            this.textBoxParameter.TabIndex = 1;
            // 
            // buttonApply
            // 
            this.buttonApply.Location = new System.Drawing.Point(173, 54);
            this.buttonApply.Name = "buttonApply";
            this.buttonApply.Size = new System.Drawing.Size(75, 23);
            this.buttonApply.TabIndex = 2;
            this.buttonApply.Text = "Apply";
            this.buttonApply.UseVisualStyleBackColor = true;
            this.buttonApply.Click += new System.EventHandler(this.buttonApply_Click);
            // 
            // buttonCancel
            // 
            this.buttonCancel.Location = new System.Drawing.Point(255, 53);
            this.buttonCancel.Name = "buttonCancel";
            this.buttonCancel.Size = new System.Drawing.Size(75, 23);
            this.buttonCancel.TabIndex = 3;
            this.buttonCancel.Text = "Cancel";
            this.buttonCancel.UseVisualStyleBackColor = true;
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // EditCommonParameterView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(334, 82);
            this.ControlBox = false;
            this.Controls.Add(this.buttonCancel);
            this.Controls.Add(this.buttonApply);
            this.Controls.Add(this.groupBoxParameter);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "EditCommonParameterView";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Text = "Edit Common Parameter";
            this.groupBoxParameter.ResumeLayout(false);
            this.groupBoxParameter.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private DataTable m_dataTable;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label labelParameter;
        private System.Windows.Forms.GroupBox groupBoxParameter;
        private System.Windows.Forms.TextBox textBoxParameter;
        private System.Windows.Forms.Button buttonApply;
        private System.Windows.Forms.Button buttonCancel;
    }
}
