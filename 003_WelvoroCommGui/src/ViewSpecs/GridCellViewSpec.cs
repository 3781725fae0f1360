
/*
 * Records where a view sits in a parent grid: zero-based Row and Column, both 0 by default, and
 * RowSpan and ColumnSpan, both 1 by default so the view covers one cell.
 * GeneralListManagerViewSpec adds one under its table at cell (0,0) and one under its button strip
 * at (0,1).
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.ViewSpecs
{
  public partial class GridCellViewSpec : NullProxyViewSpec
  {
    private int m_row, m_col;

    [StatePropertyAttribute(FieldTypes.Integer)]
    [System.ComponentModel.Category("GridCellViewSpec")]
    [System.ComponentModel.Description("")]
    public int Row
    {
      get { return m_row; }
      set { m_row = value; }
    }

    [StatePropertyAttribute(FieldTypes.Integer)]
    [System.ComponentModel.Category("GridCellViewSpec")]
    [System.ComponentModel.Description("")]
    public int Column
    {
      get { return m_col; }
      set { m_col = value; }
    }

    /// <summary>
    /// Both spans default to 1, one cell in each direction.
    /// </summary>
    private int m_rowSpan = 1;
    [StatePropertyAttribute(FieldTypes.Integer)]
    [System.ComponentModel.Category("GridCellViewSpec")]
    [System.ComponentModel.Description("")]
    public int RowSpan
    {
      get { return m_rowSpan; }
      set { m_rowSpan = value; }
    }

    private int m_colSpan = 1;
    [StatePropertyAttribute(FieldTypes.Integer)]
    [System.ComponentModel.Category("GridCellViewSpec")]
    [System.ComponentModel.Description("")]
    public int ColumnSpan
    {
      get { return m_colSpan; }
      set { m_colSpan = value; }
    }


    public GridCellViewSpec()
	  {
	  }
  }

}
