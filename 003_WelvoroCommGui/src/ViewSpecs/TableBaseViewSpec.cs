/*
 * Panel that builds a table from a DynamicGridLayoutViewSpec child created in the constructor.
 * AddHeaderLabels puts labels in grid row 0, and AddViewSpecRow appends data rows below the
 * header. Each cell gets a child GridCellViewSpec named "CellInfo" that holds its grid row and
 * column. m_cellViewSpecs maps (row, column) to the cell's spec, and m_rowSpecs maps the data row
 * index, without the header offset, to the row's list. SetColumnInfo replaces the column
 * definitions and resets the column count.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
  //Panel with 'table' base
  public class TableBaseViewSpec : PanelViewSpec
  {
    /// <summary>
    /// Created and added as a child in the constructor, so it exists before any header, row or
    /// column is added.
    /// </summary>
    protected DynamicGridLayoutViewSpec m_table;
    /// <summary>
    /// Counts data rows only; the header offset is added when the grid row is computed.
    /// </summary>
    protected int m_curRow;

    #region Properties
    protected bool m_hasHeader = true;
    protected int m_numCols = 3;
    protected int m_maximumVisibleRows = -1;
    protected bool m_showCellUnits = true;

    [StateProperty(FieldTypes.Boolean)]
    [Category("TableSpecialViewSpec"), Description("If true, show the group border.")]
    public bool HasHeader
    {
      get
      {
        return m_hasHeader;
      }
      set
      {
        m_hasHeader = value;
      }
    }

    [StateProperty(FieldTypes.Integer)]
    [Category("TableSpecialViewSpec"), Description("If true, show the group border.")]
    public int MaximumVisibleRows
    {
      get
      {
        return m_maximumVisibleRows;
      }
      set
      {
        m_maximumVisibleRows = value;
      }
    }

    [StateProperty(FieldTypes.Boolean)]
    [Category("TableSpecialViewSpec"), Description("If false, number cells have no units picker; the table's caption names the units.")]
    public bool ShowCellUnits
    {
      get
      {
        return m_showCellUnits;
      }
      set
      {
        m_showCellUnits = value;
      }
    }

    [StateProperty(FieldTypes.Integer)]
    [Category("TableSpecialViewSpec"), Description(".")]
    public int NumCols
    {
      get
      {
        return m_numCols;
      }
      set
      {
        m_numCols = value;
      }
    }
    #endregion Properties

    #region Constructor
    public TableBaseViewSpec()
    {
      m_rowSpecs = new Dictionary<int, List<IViewSpec>>();
      m_table = new DynamicGridLayoutViewSpec();
      m_table.Name = "Table";
      m_table.Height = -1;
      m_table.ForceAutoSizeOff = true;
      m_table.Width = -1;
      m_table.RowsAreFixed = true;
      this.Add(m_table);
      m_cellViewSpecs = new Dictionary<CBPair<int,int>, IViewSpec>();
      m_headerLabels = new List<string>();
    }
    #endregion Constructor

    #region Communication
    /// <summary>
    /// Both overrides are empty and skip the base class, so suspend and resume calls have no effect
    /// on this panel.
    /// </summary>
    public override void SuspendGuiUpdates(ICommContext context)
    {
    }

    public override void ResumeGuiUpdates(ICommContext context)
    {
    }
    #endregion Communication

    #region table management functions
    protected List<string> m_headerLabels;
    protected Dictionary<CBPair<int, int>, IViewSpec> m_cellViewSpecs;
    protected Dictionary<int, List<IViewSpec>> m_rowSpecs;

    public virtual void AddHeaderLabels(List<string> labels)
    {
      // Keeps a reference to the caller's list, so later changes to that list show up in
      // m_headerLabels.
      m_headerLabels = labels;
      for (int cntr = 0; cntr < labels.Count; cntr++)
      {
        LabelViewSpec label = null;
        string labelName = string.Format("Header_{0}", cntr);
        bool initialize = true;
        // Header labels named Header_0, Header_1 and so on are reused when present, so calling
        // again updates the labels in place. Reused labels are refreshed at the end of each pass.
        if (m_table.Contains(labelName))
        {
          label = (m_table[labelName] as LabelViewSpec);
          initialize = false;
        }
        else
        {
          label = new LabelViewSpec();
          m_table.Add(label);

        }
        label.Name = labelName;
        label.Label = labels[cntr];
        GridCellViewSpec labelCell = null;
        string cellName = "CellInfo";
        if (label.Contains(cellName))
        {
          labelCell = label[cellName] as GridCellViewSpec;
        }
        else
        {
          labelCell = new GridCellViewSpec();
          label.Add(labelCell);
        }
        labelCell.Name = cellName;
        labelCell.Row = 0; //header is row 0
        labelCell.Column = cntr;
        m_cellViewSpecs[new CBPair<int, int>(0, cntr)] = label;
        if (!initialize)
          label.RefreshValues(CurrentContext, false);
      }
      // An empty list turns HasHeader off, so the next data row is placed at grid row 0 instead of
      // 1.
      HasHeader = (labels.Count > 0) ? true : false;
    }

    public virtual void AddViewSpecRow(List<IViewSpec> specs)
    {
      // Example: with a header and two rows already added, m_curRow is 2, so the new row goes to
      // grid row 3.
      int row = m_curRow + ((HasHeader) ? 1 : 0);
      // Grows the column count when a row is wider, for example 4 specs against 3 columns gives 4.
      if (specs.Count > m_numCols)
        m_numCols = specs.Count;

      for (int cntr = 0; cntr < specs.Count; cntr++)
      {
        IViewSpec viewSpec = specs[cntr];
        // The tag puts column first and row second, as in "Cell_3,1", while the dictionary key
        // below uses (row, column).
        viewSpec.Tag = string.Format("Cell_{0},{1}", cntr, row);
        m_table.Add(viewSpec);
        GridCellViewSpec gridInfo = new GridCellViewSpec();
        gridInfo.Name = "CellInfo";
        gridInfo.Row = row;
        gridInfo.Column = cntr;
        viewSpec.Add(gridInfo);

        // This allows us to find the index to the corresponding column
        m_cellViewSpecs[new CBPair<int, int>(row, cntr)] = viewSpec;
      }
      m_rowSpecs[m_curRow] = specs;
      m_curRow++;
      // After a row is placed at grid row r, the grid has r + 1 rows, counting the header row.
      m_table.NumRows = row + 1;
    }

    public virtual void SetColumnInfo(List<CBTriplet<string, ColumnSizeType, float>> columns)
    {
      // Removes only the existing ColumnViewSpec children, so the cells and header labels stay.
      m_table.Clear<ColumnViewSpec>();
      for (int cntr = 0; cntr < columns.Count; cntr++)
      {
        CBTriplet<string, ColumnSizeType, float> colInfo = columns[cntr];
        ColumnViewSpec colSpec = new ColumnViewSpec();
        colSpec.Name = colInfo.First;
        colSpec.ColumnType = colInfo.Second;
        //Add if condition to change the Open area column size also 
        if (colInfo.First.ToString()== "Cable Cutout" || colInfo.First.ToString() == "% Open Area")
        {
            colSpec.ColumnSize = 18.0f;
        }
        else
        {         
            colSpec.ColumnSize = colInfo.Third;
        }
       

        m_table.Add(colSpec);
      }
      // Resets the column count to the number of definitions, overriding any growth from
      // AddViewSpecRow.
      m_numCols = columns.Count;
    }
    #endregion table management functions
}
}
