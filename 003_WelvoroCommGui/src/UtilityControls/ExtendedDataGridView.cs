/*
 * A data grid whose row selection can be switched off. The m_dontSelect flag blocks
 * SetSelectedRowCore and hides the SelectionChanged event, and it starts out set. Public methods
 * and mouse clicks lift the flag for the duration of their own call and then restore it. After
 * PrepareToRemove, the selection methods and the DataTable check in OnPaint do nothing.
 * SelectionChangedByMouse is raised on selection changes once a mouse button has been pressed on
 * the grid.
 */
namespace Welvoro.Comm.Gui.UtilityControls
{
  using System;
  using System.Collections.Generic;
  using System.Data;
  using System.Windows.Forms;

  public class ExtendedDataGridView : DataGridView
  {
    private List<string> m_selectedRows;
    private int m_idPos;
    private bool m_noSelections = true;
    /// <summary>
    /// Starts true, so SetSelectedRowCore ignores selection until a caller lifts the flag.
    /// </summary>
    private bool m_dontSelect = true;
    private bool m_isDeactivated;
    private bool m_mouseDown;

    public event SelectionChangeFollowingMouseDown SelectionChangedByMouse;

    public ExtendedDataGridView()
    {
      m_selectedRows = new List<string>();
      m_idPos = 0;
    }

    /// <summary>
    /// Prepares for tab removal cleanup.
    /// </summary>
    public void PrepareToRemove()
    {
      m_isDeactivated = true;
    }

    /// <summary>
    /// Clears the selections.
    /// </summary>
    public void ClearSelections()
    {
      if ( !m_isDeactivated )
      {
        if ( m_dontSelect )
        {
          // The flag is lifted so that the base clearing can reach SetSelectedRowCore and actually
          // unselect rows. It is set back to true afterwards.
          m_dontSelect = false;
          this.ClearSelection();
          m_dontSelect = true;
        }
        else
        {
          this.ClearSelection();
        }
      }
    }

    /// <summary>
    /// Disables the row selections.
    /// </summary>
    /// <param name="disable">if set to <c>true</c> [disable].</param>
    public void DisableRowSelections(bool disable)
    {
      m_dontSelect = disable;
    }

    public void SelectRowId(int id)
    {
      if ( !m_isDeactivated )
      {
        // The base overload clears every selection except row index id (-1 excepts no column) and
        // then selects that row.
        ClearSelection(-1, id, true);
      }
    }

    public void SetSelectedRow(string row)
    {
      if ( !m_isDeactivated )
      {
        // The caller's flag is saved and put back afterwards, so this call never changes the
        // selection policy.
        bool holdDontSelect = m_dontSelect;
        m_dontSelect = false;
        List<string> selectedRows = new List<string>();

        if ( !String.IsNullOrEmpty(row) )
        {
          selectedRows.Add(row);
        }

        this.SetSelectedRows(selectedRows);

        m_dontSelect = holdDontSelect;
      }
    }

    public void SetSelectedRows(List<string> ids)
    {
    }

    protected override void OnMouseDown(MouseEventArgs e)
    {
      if ( !m_isDeactivated )
      {
        bool holdDontSelect = m_dontSelect;
        // The user's click may select even while programmatic selection is gated; the previous
        // flag is restored right after.
        m_dontSelect = false;
        base.OnMouseDown(e);
        m_dontSelect = holdDontSelect;
      }
      // Set even when the grid is deactivated.
      m_mouseDown = true;
    }

    protected override void OnSelectionChanged(EventArgs e)
    {
      if ( !m_dontSelect && !m_isDeactivated )
      {
        base.OnSelectionChanged(e);
      }

      // Raised regardless of the gate, so mouse listeners hear about changes that SelectionChanged
      // subscribers do not.
      if ( m_mouseDown )
      {
        if ( SelectionChangedByMouse != null )
        {
          SelectionChangedByMouse();
        }
      }
    }

    protected override void SetSelectedRowCore(int rowIndex, bool selected)
    {
      if ( !m_dontSelect )
      {
        base.SetSelectedRowCore(rowIndex, selected);
      }
    }

    protected override void SetVisibleCore(bool value)
    {
      base.SetVisibleCore(value);
    }

    protected override void OnPaint(PaintEventArgs e)
    {
      if ( !m_isDeactivated )
      {
        // Only a DataTable source is checked for pending rows.
        DataTable table = this.DataSource as DataTable;
        // When the grid reports more rows than the bound table holds, for example 5 against 4, the
        // table's pending changes are committed before painting.
        if ( table != null && this.RowCount > table.Rows.Count )
        {
          table.AcceptChanges();
        }
      }
      base.OnPaint(e);
    }

    protected override void OnRowsAdded(DataGridViewRowsAddedEventArgs e)
    {
      base.OnRowsAdded(e);
    }
  }
}
