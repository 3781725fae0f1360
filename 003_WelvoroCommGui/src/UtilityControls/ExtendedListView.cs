/*
 * A details-style list view filled from a DataTable. SetFromTable builds a leading row-number
 * column plus one column per table column, and records name-to-caption maps both ways. It then
 * passes caption-keyed row dictionaries to InitializeRowData, which fills the sub-items by
 * matching column header text. Each column's Tag holds a display flag, and RefreshColumnVisibility
 * applies it by hiding columns at zero width.
 */
namespace Welvoro.Comm.Gui.UtilityControls
{
  using System.Collections.Generic;
  using System.Windows.Forms;
  using Welvoro.Comm.Base;
  using Welvoro.Comm.Utils;
  using System.Data;
  using Welvoro.Comm.Containers;
  using System;

  public class ExtendedListView : ListView
  {
    private class ListBoxData
    {
      private IAtomList m_data;

      public IAtomList Data
      {
        get { return m_data; }
      }

      public ListBoxData(IAtomList data)
      {
        m_data = data;
      }

      public override string ToString()
      {
        if (Data == null)
        {
          return string.Empty;
        }

        List<IAtomComm> atomComms = Data.RawAtoms;

        List<string> strings = new List<string>();

        foreach (IAtomComm atomComm in atomComms)
        {
          strings.Add(atomComm.DisplayValue);
        }
        return StringUtilities.JoinByComma(strings);
      }
    }

    /// <summary>
    /// Caption to column name. SetFromTable clears it before rebuilding it.
    /// </summary>
    private Dictionary<string, string> m_displayNameMap;
    /// <summary>
    /// Column name to caption. SetFromTable never clears it, so entries from earlier tables stay.
    /// </summary>
    private Dictionary<string, string> m_columnNameMap;

    public ExtendedListView()
      : base()
    {
      m_displayNameMap = new Dictionary<string, string>();
      m_columnNameMap = new Dictionary<string, string>();
    }

    public void AddCommDataItem(IAtomList data)
    {
    }

    public void ClearAllItems()
    {
      Items.Clear();
    }

    public List<IAtomList> GetData()
    {
      List<IAtomList> atomList = new List<IAtomList>();

      foreach (object item in Items)
      {
        if (item is ListBoxData)
        {
          atomList.Add(((ListBoxData)item).Data);
        }
      }
      return atomList;
    }

    public void SetColumnInfo(List<CBTriplet<string,string,bool>> colData)
    {
      Columns.Clear();

      foreach ( CBTriplet<string,string,bool> cb in colData )
      {
        // The header text is the caption (Second), which is the key InitializeRowData matches row
        // values against.
        ColumnHeader ch = Columns.Add(cb.Second);

        m_columnNameMap[cb.First] = cb.Second;
        m_displayNameMap[cb.Second] = cb.First;

        // Boxed display flag, later unboxed by RefreshColumnVisibility.
        ch.Tag = cb.Third;
      }
    }

    public void RefreshColumnVisibility()
    {
      for ( int i = 0; i < Columns.Count; i++ )
      {
        // Visible columns are sized to fit their header text. Hidden ones get zero width but stay
        // in place, so sub-item positions do not shift.
        if ( (bool)Columns[i].Tag )
        {
          Columns[i].AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize);
        }
        else
        {
          Columns[i].AutoResize(ColumnHeaderAutoResizeStyle.None);
          Columns[i].Width = 0;
        }
      }
    }

    public void SetFromTable(DataTable table, List<string> hiddenColumns)
    {
      this.SuspendLayout();

      BeginUpdate();
      List<CBTriplet<string, string, bool>> cgdData = new List<CBTriplet<string, string, bool>>();

      List<string> fields = new List<string>();
      List<bool> fieldDisplay = new List<bool>();

      m_displayNameMap.Clear();

      // Column 0 has an empty header, is always shown, and holds the row number.
      cgdData.Add(new CBTriplet<string, string, bool>("", "", true));
      fields.Add("");
      fieldDisplay.Add(true);

      foreach (DataColumn col in table.Columns)
      {
        m_displayNameMap[col.Caption] = col.ColumnName;
        m_columnNameMap[col.ColumnName] = col.Caption;

        fields.Add(col.Caption);

        // Hidden columns are matched by caption, not by column name.
        bool display = !(hiddenColumns.Contains(col.Caption));

        fieldDisplay.Add(display);

        // The third value is display, so it is false for the hidden columns.
        cgdData.Add(new CBTriplet<string, string, bool>(col.ColumnName, col.Caption, display));
      }

      SetColumnInfo(cgdData);

      List<Dictionary<string, string>> rowData = new List<Dictionary<string, string>>();

      foreach (DataRow row in table.Rows)
      {
        Dictionary<string, string> rowDat = new Dictionary<string, string>();
        for (int i = 0; i < row.ItemArray.Length; i++)
        {
          // Row values are keyed by caption, with surrounding whitespace trimmed. For example, a
          // column named "nm" with caption "Name" stores its cell under "Name".
          rowDat[m_columnNameMap[table.Columns[i].ColumnName]] = row.ItemArray[i].ToString().Trim();
        }
        rowData.Add(rowDat);
      }

      InitializeRowData(rowData);

      EndUpdate();
      this.ResumeLayout(true);
    }

    public void InitializeRowData(List<Dictionary<string, string>> data)
    {
      Items.Clear();
      int rowId = 0;
      foreach ( Dictionary<string,string> row in data )
      {
        // Row numbers start at 1. Column 0 is skipped below because the item text already fills
        // it.
        ListViewItem item = new ListViewItem($"{++rowId}", 0);

        for(int i = 1; i < Columns.Count; i++ )
        {
          // A header with no matching key gets an empty sub-item, so every row keeps one cell per
          // column.
          if (row.ContainsKey(Columns[i].Text))
          {
            item.SubItems.Add(row[Columns[i].Text]);
          }
          else
          {
            item.SubItems.Add(string.Empty);
          }
        }
        Items.Add(item);
      }

      RefreshColumnVisibility();
    }
  }
}
