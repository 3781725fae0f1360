/*
 * Hosts a PropertyGrid in the single cell of a TableLayoutPanel, both docked to fill the control.
 * Apart from construction and disposal it exposes no members, so the grid cannot be reached from
 * outside.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UserControls {
    public class DynamicPropertyGrid : UserControl {
        
        private IContainer components;
        private TableLayoutPanel m_toptableLayoutPanel;
        private PropertyGrid m_propertyGrid;

        public DynamicPropertyGrid(){
            InitializeComponent();
        }

        protected override void Dispose(bool disposing) {
            if(disposing && components != null) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent() {
            m_toptableLayoutPanel = new TableLayoutPanel();
            m_propertyGrid = new PropertyGrid();
            m_toptableLayoutPanel.SuspendLayout();
            SuspendLayout();
            m_toptableLayoutPanel.ColumnCount = 1;
            m_toptableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 50F));
            m_toptableLayoutPanel.Controls.Add(m_propertyGrid, 0, 0);
            m_toptableLayoutPanel.Dock = DockStyle.Fill;
            m_toptableLayoutPanel.Location = new Point(0, 0);
            m_toptableLayoutPanel.Name = "m_toptableLayoutPanel";
            m_toptableLayoutPanel.RowCount = 1;
            m_toptableLayoutPanel.RowStyles.Add(new RowStyle(SizeType.Percent, 50F));
            m_toptableLayoutPanel.Size = new Size(150, 150);
            m_toptableLayoutPanel.TabIndex = 0;
            m_propertyGrid.Dock = DockStyle.Fill;
            m_propertyGrid.Location = new Point(3, 3);
            m_propertyGrid.Name = "m_propertyGrid";
            m_propertyGrid.Size = new Size(144, 144);
            m_propertyGrid.TabIndex = 0;
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(m_toptableLayoutPanel);
            Name = "DynamicPropertyGrid";
            m_toptableLayoutPanel.ResumeLayout(false);
            ResumeLayout(false);
        }
    }
}
