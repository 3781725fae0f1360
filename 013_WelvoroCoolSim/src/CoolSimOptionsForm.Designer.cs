namespace Welvoro.CoolSim
{
    partial class CoolSimOptionsForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.tbMaxSCRecords = new System.Windows.Forms.TextBox();
            this.tbMaxPropRecords = new System.Windows.Forms.TextBox();
            this.tbMaxGenPropRecords = new System.Windows.Forms.TextBox();
            this.button1 = new System.Windows.Forms.Button();
            this.button2 = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(12, 15);
            this.label1.Name = "label1";
            this.label1.Text = "Max. super-critical records:";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(12, 41);
            this.label2.Name = "label2";
            this.label2.Text = "Max. property result records:";
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(12, 67);
            this.label3.Name = "label3";
            this.label3.Text = "Max. general property result records:";
            // 
            // tbMaxSCRecords
            // 
            this.tbMaxSCRecords.Location = new System.Drawing.Point(210, 12);
            this.tbMaxSCRecords.Name = "tbMaxSCRecords";
            this.tbMaxSCRecords.Size = new System.Drawing.Size(100, 20);
            this.tbMaxSCRecords.TabIndex = 0;
            // 
            // tbMaxPropRecords
            // 
            this.tbMaxPropRecords.Location = new System.Drawing.Point(210, 38);
            this.tbMaxPropRecords.Name = "tbMaxPropRecords";
            this.tbMaxPropRecords.Size = new System.Drawing.Size(100, 20);
            this.tbMaxPropRecords.TabIndex = 1;
            // 
            // tbMaxGenPropRecords
            // 
            this.tbMaxGenPropRecords.Location = new System.Drawing.Point(210, 64);
            this.tbMaxGenPropRecords.Name = "tbMaxGenPropRecords";
            this.tbMaxGenPropRecords.Size = new System.Drawing.Size(100, 20);
            this.tbMaxGenPropRecords.TabIndex = 2;
            // 
            // button1
            // 
            this.button1.Location = new System.Drawing.Point(154, 100);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(75, 23);
            this.button1.TabIndex = 3;
            this.button1.Text = "OK";
            this.button1.Click += new System.EventHandler(this.button1_Click);
            // 
            // button2
            // 
            this.button2.Location = new System.Drawing.Point(235, 100);
            this.button2.Name = "button2";
            this.button2.Size = new System.Drawing.Size(75, 23);
            this.button2.TabIndex = 4;
            this.button2.Text = "Cancel";
            this.button2.Click += new System.EventHandler(this.button2_Click);
            // 
            // CoolSimOptionsForm
            // 
            this.AcceptButton = this.button1;
            this.CancelButton = this.button2;
            this.ClientSize = new System.Drawing.Size(324, 135);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.tbMaxSCRecords);
            this.Controls.Add(this.tbMaxPropRecords);
            this.Controls.Add(this.tbMaxGenPropRecords);
            this.Controls.Add(this.button1);
            this.Controls.Add(this.button2);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "CoolSimOptionsForm";
            this.Text = "Options";
            this.Load += new System.EventHandler(this.CoolSimOptionsForm_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox tbMaxSCRecords;
        private System.Windows.Forms.TextBox tbMaxPropRecords;
        private System.Windows.Forms.TextBox tbMaxGenPropRecords;
        private System.Windows.Forms.Button button1;
        private System.Windows.Forms.Button button2;
    }
}
