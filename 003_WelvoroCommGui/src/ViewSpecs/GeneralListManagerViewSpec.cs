/*
 * Builds a two-column list manager: a table of items on the left and a vertical strip of buttons
 * on the right, placed in one grid. buildSpec creates the grid, the table and the button layout.
 * It fills the table columns from the comma-separated ColumnFieldsToDisplay and
 * ColumnFieldsDisplayNames lists, and leaves the buttons to the overridable buildButtons.
 * refreshValues later pulls this node's data, takes its first entry as a T container and turns
 * each child container into one table row, recording each row's index in m_selMap.
 * FireValueChanged sends a ValueChanged command addressed to this spec and, when one is set, its
 * buddy.
 */
using System;
using System.Collections.Generic;


using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
  public partial class GeneralListManagerViewSpec<T> : PanelViewSpec
    where T:IContainerComm
  {
    protected GridLayoutViewSpec m_group;
    protected string m_editingType;
    protected string m_editingItemLabel;
    protected LineGroupViewSpec m_lineGroup;
    protected TableViewSpec m_lineItems;
    /// <summary>
    /// Field names read from each item for the table columns, in column order; the first entry also
    /// supplies the m_selMap key of each row.
    /// </summary>
    protected List<string> m_colFields;
    /// <summary>
    /// Column headers matched to m_colFields by index, so it must hold at least as many entries as
    /// m_colFields or updateTableViewSpec throws when indexing it.
    /// </summary>
    protected List<string> m_colFieldsDisplayNames;

    /// <summary>
    /// Maps the string value of each row's first column field to that row's position in the data
    /// last sent to the table.
    /// </summary>
    protected Dictionary<string, int> m_selMap;

    protected Dictionary<string, ButtonViewSpec> m_buttons;

    protected IViewSpec m_desc;

    [StatePropertyAttribute(FieldTypes.Text)]
    [System.ComponentModel.Category("ListManagerViewSpec")]
    [System.ComponentModel.Description("type to edit")]
    public virtual string EditingItemLabel
    {
      get { return m_editingItemLabel; }
      set { m_editingItemLabel = value; }
    }

    [StatePropertyAttribute(FieldTypes.Text)]
    [System.ComponentModel.Category("ListManagerViewSpec")]
    [System.ComponentModel.Description("columns of table view")]
    public virtual string ColumnFieldsToDisplay
    {
      // Stored as a list, but exposed and accepted as one comma-separated string, e.g. "Name,Size"
      // becomes two columns.
      get { return m_colFields.JoinByComma(); }
      set { m_colFields = value.SplitByComma(); }
    }

    [StatePropertyAttribute(FieldTypes.Text)]
    [System.ComponentModel.Category("ListManagerViewSpec")]
    [System.ComponentModel.Description("columns of table view")]
    public virtual string ColumnFieldsDisplayNames
    {
      get { return m_colFieldsDisplayNames.JoinByComma(); }
      set { m_colFieldsDisplayNames = value.SplitByComma(); }
    }

    protected int m_maxInputs = 2;
    [StatePropertyAttribute(FieldTypes.Integer)]
    [System.ComponentModel.Category("ListManagerViewSpec")]
    [System.ComponentModel.Description("type to edit")]
    public virtual int MaxInputs
    {
      get { return m_maxInputs; }
      set { m_maxInputs = value; }
    }

    protected bool m_showLineNumbers = true;
    [StatePropertyAttribute(FieldTypes.Boolean)]
    [System.ComponentModel.Category("ListManagerViewSpec")]
    [System.ComponentModel.Description("type to edit")]
    public virtual bool ShowLineNumbers
    {
      get { return m_showLineNumbers; }
      set { m_showLineNumbers = value; }
    }

    public GeneralListManagerViewSpec()
    {
      m_type = ControlTypes.Panel;

      m_editingItemLabel = "Item";
      m_colFieldsDisplayNames = new List<string>();
      m_colFields = new List<string>();
      m_selMap = new Dictionary<string, int>();
      m_buttons = new Dictionary<string, ButtonViewSpec>();
    }

    public void SetDescriptionViewSpec(IViewSpec desc, ICommContext context)
    {
      m_desc = desc;
    }

    protected virtual void buildButtons(IViewSpec parent, ICommContext context)
    {
    }

    public virtual List<T> GetSelectedList(ICommContext context)
    {
      return new List<T>();
    }

    protected virtual List<T> getListData(ICommContext context)
    {
      GetData(context);
      return new List<T>{};
    }

    protected override void buildSpec(ICommContext context)
    {
      #region Left Group
      // The outer grid is one row by two columns: column 0 takes 43 percent of the width for the
      // table, column 1 is fixed at 80 for the buttons, and the single row is fixed at 500.
      GridLayoutViewSpec group = new GridLayoutViewSpec();
      group.Name = "ListManager";
      group.NumCols = 2;
      group.NumRows = 1;
      group.Height = -1;
      group.Width = -1;
      this.Add(group);

      ColumnViewSpec col = new ColumnViewSpec();
      col.Name = "LeftColumn";
      col.ColumnType = ColumnSizeType.Percent;
      col.ColumnSize = 43;
      group.Add(col);

      col = new ColumnViewSpec();
      col.Name = "ButtonsColumn";
      col.ColumnType = ColumnSizeType.Absolute;
      col.ColumnSize = 80;
      group.Add(col);

      RowViewSpec rvs = new RowViewSpec();
      rvs.Name = "TopRow";
      rvs.RowType = RowSizeType.Absolute;
      rvs.RowSize = 500;
      group.Add(rvs);

      m_lineItems = new TableViewSpec();
      m_lineItems.Name = "Items";
      m_lineItems.ShowLineNumbers = false;
      m_lineItems.BuddyId = GUID;
      m_lineItems.CanSort = false;
      group.Add(m_lineItems);

      // Column definitions are added only after m_lineItems exists, since updateTableViewSpec
      // writes into it.
      updateTableViewSpec(context);
      #endregion

      #region ButtonLayout group
      VerticalLayoutViewSpec buttonGroup = new VerticalLayoutViewSpec();
      buttonGroup.Name = "ButtonLayout";
      group.Add(buttonGroup);

      GridCellViewSpec gridCell = new GridCellViewSpec();
      gridCell.Name = "ButtonsCellInfo";
      gridCell.Row = 0;
      gridCell.Column = 1;
      buttonGroup.Add(gridCell);

      buildButtons(buttonGroup, context);
      // Height is 22 per entry counted in buttonGroup after buildButtons has run, e.g. a count of
      // 4 gives 88.
      buttonGroup.Height = buttonGroup.Count * 22;
      #endregion

      // The base build runs only after the grid, table and button strip have been added.
      base.buildSpec(context);
    }

    private void updateTableViewSpec(ICommContext context)
    {
      // Clearing first lets this rebuild run again without duplicating the cell marker or the
      // columns.
      m_lineItems.ClearAll();

      // Places the table in row 0, column 0 of the outer grid.
      GridCellViewSpec gridCellInfo = new GridCellViewSpec();
      gridCellInfo.Name = "ListCellInfo";
      gridCellInfo.Row = 0;
      gridCellInfo.Column = 0;
      m_lineItems.Add(gridCellInfo);
      for (int i = 0; i < m_colFields.Count; i++)
      {
        ColumnViewSpec fieldCol = new ColumnViewSpec();
        fieldCol.Name = m_colFields[i];
        fieldCol.Label = m_colFieldsDisplayNames[i];
        m_lineItems.Add(fieldCol);
      }
    }

    public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
    {
      base.HandleCommandEvent(sender, args);
    }

    protected override void refreshValues(ICommContext context)
    {
      // Nothing is filled until buildSpec has created the table and its control proxy implements
      // ITable.
      if (m_lineItems == null || !(m_lineItems.ControlProxy as ITable != null))
        return;

      // The context's current node is set to this spec before GetData reads through it.
      context.CurrentNode = this;
      List<ICommBase> data = GetData(context);

      List<List<object>> newData = new List<List<object>>();
      // Only the first data entry is used, and only when it is a T; otherwise the table keeps its
      // rows. Its children become rows in order, and a child that is not an IContainerComm is
      // skipped without taking a row index, e.g. children A (container), B (not), C (container)
      // give rows 0 and 1, with C recorded at index 1.
      if (data.Count > 0 && data[0] is T)
      {
        foreach (ICommBase singleData in (T)data[0])
        {
          if (singleData is IContainerComm)
          {
            IContainerComm singleDataContainer = (IContainerComm)singleData;
            List<object> retList = new List<object>();
            for (int i = 0; i < m_colFields.Count; i++)
              retList.Add(singleDataContainer.GetPropertyOrAtomValue(m_colFields[i]));

            // Reads m_colFields[0] again with the extra true argument to get the key; this needs
            // at least one column field and a value castable to string.
            string guidStr = (string)singleDataContainer.GetPropertyOrAtomValue(m_colFields[0], true);
            m_selMap[guidStr] = newData.Count;
            newData.Add(retList);
          }
        }

        (m_lineItems.ControlProxy as ITable).SetRowData(newData);

        // A non-empty SelectedId is reapplied to the table after its rows are replaced.
        if (!string.IsNullOrEmpty(SelectedId))
          m_lineItems.SelectedId = SelectedId;
      }
    }

    protected override void applyValues(ICommContext context)
    {
    }

    public virtual void FireValueChanged(bool fireEvent)
    {
      // The payload carries the proxy's StringValue only when the proxy implements IValue;
      // otherwise the dictionary goes out empty.
      Dictionary<string, object> data = new Dictionary<string, object>();
      if (ControlProxy is IValue)
        data["ValueChanged"] = ((IValue)ControlProxy).StringValue;

      // The target is this GUID alone, or "GUID,BuddyId" when a buddy is set.
      string target = GUID;
      if (!string.IsNullOrEmpty(BuddyId))
        target += "," + BuddyId;

      CommandEventArgs args = new CommandEventArgs(
        "ValueChanged",
        target,
        CurrentContext,
        data
        );
      // fireEvent is passed straight through to FireEvent along with the built arguments.
      FireEvent(args, fireEvent);
    }
  }

}
