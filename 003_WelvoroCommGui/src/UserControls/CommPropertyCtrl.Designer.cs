namespace Welvoro.Comm.Gui.UserControls {
    partial class CommPropertyCtrl {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if(disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.commPropsCtrl = new System.Windows.Forms.PropertyGrid();
            this.SuspendLayout();
            // 
            // commPropsCtrl
            // 
            this.commPropsCtrl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.commPropsCtrl.Location = new System.Drawing.Point(0, 0);
            this.commPropsCtrl.Margin = new System.Windows.Forms.Padding(0);
            this.commPropsCtrl.Name = "commPropsCtrl";
            this.commPropsCtrl.Size = new System.Drawing.Size(253, 211);
            this.commPropsCtrl.TabIndex = 0;
            // 
            // CommPropertyCtrl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.commPropsCtrl);
            this.Name = "CommPropertyCtrl";
            this.Size = new System.Drawing.Size(253, 211);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.PropertyGrid commPropsCtrl;
    }
}
