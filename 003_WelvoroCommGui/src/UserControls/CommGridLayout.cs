/*
 * Wraps a TableLayoutPanel built in code. It starts with two columns, a fixed 70-pixel one and an
 * auto-sized one, and grows by rows. Callers add rows of control pairs or place single controls at
 * a cell, and Panel exposes the grid for direct use.
 */
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UserControls {
    public partial class CommGridLayout : UserControl {
        private TableLayoutPanel m_gridLayout;

        /// <summary>
        /// Get this panel
        /// </summary>
        public TableLayoutPanel Panel { get { return m_gridLayout; } }

        public int RowCount { get { return m_gridLayout.RowCount; } }
        public int ColumnCount { get { return m_gridLayout.ColumnCount; } }
        public CommGridLayout() {
            m_gridLayout = new TableLayoutPanel();
            m_gridLayout.GrowStyle = TableLayoutPanelGrowStyle.AddRows;
            m_gridLayout.Anchor = AnchorStyles.Left | AnchorStyles.Right | AnchorStyles.Top | AnchorStyles.Bottom;


            InitializeComponent();
            m_gridLayout.ColumnCount = 2;
            m_gridLayout.ColumnStyles.Add(new ColumnStyle(SizeType.Absolute, 70));
            m_gridLayout.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize, 100));

            Controls.Add(m_gridLayout);

        }

        public void AddColumn(ColumnStyle style) {
            Panel.ColumnCount = Panel.ColumnCount + 1;
            Panel.ColumnStyles.Add(style);
        }

        public void AddRow(RowStyle style) {
            Panel.RowCount = Panel.RowCount + 1;
            Panel.RowStyles.Add(style);
        }

        /// <summary>
        /// Takes row before column, while TableLayoutPanel.Controls.Add takes column before row,
        /// hence the swapped arguments.
        /// </summary>
        public void AddControl(Control control, int row, int col) {
            Panel.Controls.Add(control, col, row);
        }
        
        /// <summary>
        /// Uses the current RowCount as the new row's index, then raises it. With RowCount 3, the
        /// controls go into row 3 and RowCount becomes 4. The style is appended in step, so styles
        /// line up with rows as long as rows are added through these methods.
        /// </summary>
        public void AddRow(Control col1, Control col2, SizeType sizeType, float size) {
            int rows = Panel.RowCount;
            Panel.Controls.Add(col1, 0, rows);
            Panel.Controls.Add(col2, 1, rows);
            Panel.RowCount = rows + 1;
            Panel.RowStyles.Add(new RowStyle(sizeType, size));
        }

    }
}
