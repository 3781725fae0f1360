using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UserControls {
    partial class UnitCtrl : UserControl {

        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose( bool disposing ) {
            if( disposing && (components != null) ) {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            this.m_unitsCombo = new System.Windows.Forms.ComboBox();
            this.m_unitLayout = new System.Windows.Forms.TableLayoutPanel();
            this.m_unitLayout.SuspendLayout();
            this.SuspendLayout();
            // 
            // m_unitsCombo
            // 
            this.m_unitsCombo.BackColor = System.Drawing.SystemColors.Window;
            this.m_unitsCombo.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_unitsCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.m_unitsCombo.FormattingEnabled = true;
            this.m_unitsCombo.Location = new System.Drawing.Point(0, 0);
            this.m_unitsCombo.Margin = new System.Windows.Forms.Padding(0);
            this.m_unitsCombo.Name = "m_unitsCombo";
            this.m_unitsCombo.Size = new System.Drawing.Size(60, 21);
            this.m_unitsCombo.TabIndex = 0;
            this.m_unitsCombo.SelectedIndexChanged += new System.EventHandler(this.m_unitsCombo_SelectedIndexChanged);
            this.m_unitsCombo.SelectedValueChanged += new System.EventHandler(this.comboBox1_SelectedValueChanged);
            // 
            // m_unitLayout
            // 
            this.m_unitLayout.ColumnCount = 1;
            this.m_unitLayout.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.m_unitLayout.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 21F));
            this.m_unitLayout.Controls.Add(this.m_unitsCombo, 0, 0);
            this.m_unitLayout.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_unitLayout.Location = new System.Drawing.Point(0, 0);
            this.m_unitLayout.Margin = new System.Windows.Forms.Padding(0);
            this.m_unitLayout.Name = "m_unitLayout";
            this.m_unitLayout.RowCount = 1;
            this.m_unitLayout.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.m_unitLayout.Size = new System.Drawing.Size(60, 21);
            this.m_unitLayout.TabIndex = 2;
            // 
            // UnitCtrl
            // 
            this.AutoSize = true;
            this.Controls.Add(this.m_unitLayout);
            this.Margin = new System.Windows.Forms.Padding(0);
            this.Name = "UnitCtrl";
            this.Size = new System.Drawing.Size(60, 21);
            this.m_unitLayout.ResumeLayout(false);
            this.ResumeLayout(false);
        }

		#endregion
        private ComboBox m_unitsCombo;
        private TableLayoutPanel m_unitLayout;
	}
}
