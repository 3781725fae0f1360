/*
 * Holds the settings of a grid layout: how many columns, rows and visible rows it has, whether
 * rows and columns are fixed, and flags for ignoring labels, keeping the last row to fill, hiding
 * the horizontal scroll and reapplying autosize. Each setting is a plain state property with no
 * checks, and the constructor starts the grid at one row by one column. Subclasses build on it:
 * HorizontalLayoutViewSpec keeps one fixed row, and GroupSelectorViewSpec uses two fixed columns.
 */
using Welvoro.Comm.Base;


using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.ViewSpecs
{
  public partial class GridLayoutViewSpec : NodeViewSpec
  {
    /// <summary>
    /// Counts start at -1, but the constructor sets rows and columns to 1, so -1 remains only in
    /// m_numVisibleRows unless a caller assigns the others.
    /// </summary>
    protected int m_numCols = -1, m_numRows = -1;
    protected int m_numVisibleRows = -1;
    /// <summary>
    /// All flags start false; subclasses such as GroupSelectorViewSpec switch some of them on in
    /// their constructors.
    /// </summary>
    protected bool m_ignoreLabels = false;
    protected bool m_autoKeepLastRowToFill = false;
    protected bool m_hideHorizontalScroll = false;
    protected bool m_reapplyAutosizeOnLayout = false;
    protected bool m_rowsAreFixed = false;
    protected bool m_columnsAreFixed = false;

    [StatePropertyAttribute(FieldTypes.Integer)]
    [System.ComponentModel.Category("GridLayoutViewSpec")]
    [System.ComponentModel.Description("")]
    public int NumCols
    {
      get { return m_numCols; }
      set { m_numCols = value; }
    }

    [StatePropertyAttribute(FieldTypes.Integer)]
    [System.ComponentModel.Category("GridLayoutViewSpec")]
    [System.ComponentModel.Description("")]
    public int NumRows
    {
      get { return m_numRows; }
      set { m_numRows = value; }
    }

    [StatePropertyAttribute(FieldTypes.Boolean)]
    [System.ComponentModel.Category("GridLayoutViewSpec")]
    [System.ComponentModel.Description("If true, hide horizontal scroll.")]
    public bool HideHorizontalScroll
    {
      get { return m_hideHorizontalScroll; }
      set { m_hideHorizontalScroll = value; }
    }

    [StatePropertyAttribute(FieldTypes.Boolean)]
    [System.ComponentModel.Category("GridLayoutViewSpec")]
    [System.ComponentModel.Description("")]
    public bool ReapplyAutosizeOnLayout
    {
      get { return m_reapplyAutosizeOnLayout; }
      set { m_reapplyAutosizeOnLayout = value; }
    }

    [StatePropertyAttribute(FieldTypes.Boolean)]
    [System.ComponentModel.Category("GridLayoutViewSpec")]
    [System.ComponentModel.Description("")]
    public bool IgnoreLabels
    {
      get { return m_ignoreLabels; }
      set { m_ignoreLabels = value; }
    }

    [StatePropertyAttribute(FieldTypes.Boolean)]
    [System.ComponentModel.Category("GridLayoutViewSpec")]
    [System.ComponentModel.Description("")]
    public bool AutoKeepLastRowToFill
    {
      get { return m_autoKeepLastRowToFill; }
      set { m_autoKeepLastRowToFill = value; }
    }

    [StatePropertyAttribute(FieldTypes.Integer)]
    [System.ComponentModel.Category("GridLayoutViewSpec")]
    [System.ComponentModel.Description("")]
    public int NumVisibleRows
    {
      get { return m_numVisibleRows; }
      set { m_numVisibleRows = value; }
    }

    [StatePropertyAttribute(FieldTypes.Boolean)]
    [System.ComponentModel.Category("GridLayoutViewSpec")]
    [System.ComponentModel.Description("")]
    public bool RowsAreFixed
    {
      get { return m_rowsAreFixed; }
      set { m_rowsAreFixed = value; }
    }

    [StatePropertyAttribute(FieldTypes.Boolean)]
    [System.ComponentModel.Category("GridLayoutViewSpec")]
    [System.ComponentModel.Description("")]
    public bool ColumnsAreFixed
    {
      get { return m_columnsAreFixed; }
      set { m_columnsAreFixed = value; }
    }

    public GridLayoutViewSpec()
    {
      m_type = Gui.Interfaces.ControlTypes.GridLayout;

      // This constructor runs before any subclass constructor, so subclasses replace these
      // defaults, e.g. GroupSelectorViewSpec turns NumCols into 2.
      NumRows = 1;
      NumCols = 1;
    }
  }

}
