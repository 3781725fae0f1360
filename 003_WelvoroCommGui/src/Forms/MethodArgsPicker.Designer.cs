namespace Welvoro.Comm.Gui.Forms
{
    partial class MethodArgsPicker
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.m_methodArgsGroup = new System.Windows.Forms.GroupBox();
            this.m_returnGroup = new System.Windows.Forms.GroupBox();
            this.m_returnLayout = new System.Windows.Forms.FlowLayoutPanel();
            this.m_methodTable = new System.Windows.Forms.TableLayoutPanel();
            this.m_ok = new System.Windows.Forms.Button();
            this.m_cancel = new System.Windows.Forms.Button();
            this.m_targetLabel = new System.Windows.Forms.Label();
            this.m_methodArgsGroup.SuspendLayout();
            this.m_returnGroup.SuspendLayout();
            this.SuspendLayout();
            // 
            // m_methodArgsGroup
            // 
            this.m_methodArgsGroup.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_methodArgsGroup.Controls.Add(this.m_returnGroup);
            this.m_methodArgsGroup.Controls.Add(this.m_methodTable);
            this.m_methodArgsGroup.Location = new System.Drawing.Point(13, 25);
            this.m_methodArgsGroup.Name = "m_methodArgsGroup";
            this.m_methodArgsGroup.Size = new System.Drawing.Size(526, 311);
            this.m_methodArgsGroup.TabIndex = 0;
            this.m_methodArgsGroup.TabStop = false;
            this.m_methodArgsGroup.Text = "method";
            // 
            // m_returnGroup
            // 
            this.m_returnGroup.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_returnGroup.Controls.Add(this.m_returnLayout);
            this.m_returnGroup.Location = new System.Drawing.Point(7, 231);
            this.m_returnGroup.Name = "m_returnGroup";
            this.m_returnGroup.Size = new System.Drawing.Size(513, 74);
            this.m_returnGroup.TabIndex = 1;
            this.m_returnGroup.TabStop = false;
            this.m_returnGroup.Text = "Return Value";
            // 
            // m_returnLayout
            // 
            this.m_returnLayout.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_returnLayout.Location = new System.Drawing.Point(7, 20);
            this.m_returnLayout.Name = "m_returnLayout";
            this.m_returnLayout.Size = new System.Drawing.Size(500, 48);
            this.m_returnLayout.TabIndex = 0;
            // 
            // m_methodTable
            // 
            this.m_methodTable.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
            this.m_methodTable.ColumnCount = 2;
            this.m_methodTable.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle());
            this.m_methodTable.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.m_methodTable.Location = new System.Drawing.Point(7, 20);
            this.m_methodTable.Name = "m_methodTable";
            this.m_methodTable.RowCount = 1;
            this.m_methodTable.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.m_methodTable.Size = new System.Drawing.Size(513, 205);
            this.m_methodTable.TabIndex = 0;
            // 
            // m_ok
            // 
            this.m_ok.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.m_ok.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.m_ok.Location = new System.Drawing.Point(383, 342);
            this.m_ok.Name = "m_ok";
            this.m_ok.Size = new System.Drawing.Size(75, 23);
            this.m_ok.TabIndex = 1;
            this.m_ok.Text = "OK";
            this.m_ok.UseVisualStyleBackColor = true;
            // 
            // m_cancel
            // 
            this.m_cancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.m_cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.m_cancel.Location = new System.Drawing.Point(464, 342);
            this.m_cancel.Name = "m_cancel";
            this.m_cancel.Size = new System.Drawing.Size(75, 23);
            this.m_cancel.TabIndex = 2;
            this.m_cancel.Text = "Cancel";
            this.m_cancel.UseVisualStyleBackColor = true;
            // 
            // m_targetLabel
            // 
            this.m_targetLabel.AutoSize = true;
            this.m_targetLabel.Location = new System.Drawing.Point(12, 9);
            this.m_targetLabel.Name = "m_targetLabel";
            this.m_targetLabel.Size = new System.Drawing.Size(72, 13);
            this.m_targetLabel.TabIndex = 3;
            this.m_targetLabel.Text = "Target Object";
            // 
            // MethodArgsPicker
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(551, 377);
            this.Controls.Add(this.m_targetLabel);
            this.Controls.Add(this.m_cancel);
            this.Controls.Add(this.m_ok);
            this.Controls.Add(this.m_methodArgsGroup);
            this.Name = "MethodArgsPicker";
            this.Text = "Method Arguments";
            this.m_methodArgsGroup.ResumeLayout(false);
            this.m_returnGroup.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.GroupBox m_methodArgsGroup;
        private System.Windows.Forms.Button m_ok;
        private System.Windows.Forms.Button m_cancel;
        private System.Windows.Forms.Label m_targetLabel;
        private System.Windows.Forms.TableLayoutPanel m_methodTable;
        private System.Windows.Forms.GroupBox m_returnGroup;
        private System.Windows.Forms.FlowLayoutPanel m_returnLayout;
    }
}
