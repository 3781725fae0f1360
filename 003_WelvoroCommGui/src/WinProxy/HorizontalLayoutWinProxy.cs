/*
 * Lays out children left to right in a single table row. The table grows by adding columns, and
 * each added control takes the next column from a running counter, with its label in the column
 * just before it when there is one. GetChildrenArea reports a combined size for the row: it sums
 * the child widths, keeps the tallest height, and lets positive view-spec sizes override measured
 * ones.
 */
using System;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Interfaces;
using System.Collections.Generic;
using System.Drawing;

namespace Welvoro.Comm.Gui.WinProxy
{
	public class HorizontalLayoutWinProxy : GridLayoutWinProxy
	{
    /// <summary>
    /// Next free column index. GetNextColumn hands it out and then advances it, so a label and its
    /// control land in consecutive columns.
    /// </summary>
    protected int m_nextAvalColumn;

		public override bool CanHaveLabel
		{
      get { return false; }
    }
		public override bool HasVisible
		{
			get { return true; }
    }
		public override bool HasEnabled
		{
			get { return true; }
    }
		public override bool HasExpanded
		{
			get { return false; }
    }
		public override bool HasChecked
		{
			get { return false; }
    }
		public override bool HasSelected
		{
			get { return false; }
    }
		public override bool HasTextFont
		{
			get { return true; }
    }
		public override bool HasTextColor
		{
			get { return true; }
    }

    protected override void constructControls()
		{
      base.constructControls();
    }

    public override void ConstructElement()
    {
      base.ConstructElement();

      ((TableLayoutPanel) m_control).GrowStyle = TableLayoutPanelGrowStyle.AddColumns;

    }

    public override void AddControl(IControlProxy child, Control label, Control control)
    {
      // A child with no control adds nothing, even if it has a label. Example on an empty table: a
      // label and a control take columns 0 and 1, and ColumnCount becomes 2 unless the spec fixes
      // the columns.
      if (control != null)
      {
        int column = 0;
        TableLayoutPanel tlp = Table;
        if (label != null)
        {
          column = GetNextColumn();
          setControl(child, label, column, 1, 0, 1);
          column = GetNextColumn();
          setControl(child, control, column, 1, 0, 1);
        }
        else
        {
          column = GetNextColumn();
          setControl(child, control, column, 1, 0, 1);
        }

        if ((!(TableSpec.ColumnsAreFixed)) && (tlp.ColumnCount <= column))
          tlp.ColumnCount = column + 1;
      }
    }

    public int GetNextColumn()
    {
      return m_nextAvalColumn++;
    }

    public override Rectangle GetChildrenArea()
    {
      List<int> area = new List<int>();
      List<String> childList = new List<string>();

      Rectangle rv = new Rectangle(0, 0, 0, 0);

      if (GetSizableObject() is Control)
      {
        Control control = (Control) GetSizableObject();
        foreach (IControlProxy child in Children)
        {
          if (child == null)
          {
            continue;
          }
          string childStr = child.Name;
          // Children whose view spec has a zero width or height are left out of the total.
          if (child.ViewSpec.Height != 0 && child.ViewSpec.Width != 0)
          {
            Control childControl = (Control) GetSizableObject();

            Rectangle childWH = child.GetChildrenArea();
            childStr = $"{childStr} {childWH}";

            if (childWH.Width > 0 && childWH.Height > 0)
            {
              // Only positive spec sizes replace the measured size; a zero or negative value keeps
              // the child's own area.
              if (child.ViewSpec.Height > 0)
              {
                childWH.Height = child.ViewSpec.Height;
              }
              if (child.ViewSpec.Width > 0)
              {
                childWH.Width = child.ViewSpec.Width;
              }

              // The first counted child supplies the starting rectangle, location included; later
              // children add their width and raise the height if they are taller. Children of
              // 100x20 and 50x30 give 150x30.
              if (rv.IsEmpty)
              {
                rv = childWH;
              }
              else
              {
                rv.Width += childWH.Width;
                if (childWH.Height > rv.Height)
                {
                  rv.Height = childWH.Height;
                }
              }
            }
          }
          childList.Add(childStr);
        }
      }
      return rv;
    }
  }
}
