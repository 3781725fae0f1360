/*
 * Shows a set of choices in a two-column grid, a fixed-size label column and a 50 percent column,
 * where only the choice at SelectedIndex is enabled. FireGroupChoiceSelection sends a targeted
 * GroupChoiceSelection command. When HandleCommandEvent sees that command coming back from this
 * same spec, it resets and refreshes, and reset re-enables children by the current SelectedIndex.
 * The selection therefore flows out as an event and back in before the children's enabled state
 * changes.
 */
using System.Collections.Generic;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using ControlTypes = Welvoro.Comm.Gui.Interfaces.ControlTypes;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
  public partial class GroupSelectorViewSpec : GridLayoutViewSpec
  {
    private GroupSelectorLayout m_layoutType;
    private bool m_isMutuallyExclusive = true;
    /// <summary>
    /// Width of the first, absolute-sized column added in buildSpec; it is 120 unless changed
    /// before the build.
    /// </summary>
    private float m_labelColumnSize = 120;

    [StatePropertyAttribute(FieldTypes.Boolean)]
    [System.ComponentModel.Category("GroupSelectorLayout")]
    [System.ComponentModel.Description("Does this button have an image?")]
    public virtual bool IsMutuallyExclusive
    {
      get { return m_isMutuallyExclusive; }
      set { m_isMutuallyExclusive = value; }
    }

    [StatePropertyAttribute(FieldTypes.Float)]
    [System.ComponentModel.Category("GroupSelectorLayout")]
    [System.ComponentModel.Description("")]
    public float LabelColumnSize
    {
      get { return m_labelColumnSize; }
      set { m_labelColumnSize = value; }
    }

    [StatePropertyAttribute(FieldTypes.Text)]
    [System.ComponentModel.Category("GroupSelectorLayout")]
    [System.ComponentModel.Description("Does this button have an image?")]
    public virtual GroupSelectorLayout GroupSelectorLayoutType
    {
      get { return m_layoutType; }
      set { m_layoutType = value; }
    }

    public GroupSelectorViewSpec()
    {
      m_type = ControlTypes.GroupSelector;
      m_layoutType = GroupSelectorLayout.VerticalDisabledVisibleLayout1;
      RowsAreFixed = true;
      ColumnsAreFixed = true;
      NumCols = 2;
      // Starting at 0 lets the first child, if available, be the enabled one on the first reset.
      SelectedIndex = 0;
      AutoKeepLastRowToFill = true;
    }

    protected override void reset(ICommContext context)
    {
      base.reset(context);

      // Each direct child view is enabled only if it is available and sits at SelectedIndex. For
      // example, with three children and SelectedIndex 1, children 0 and 2 are disabled and child
      // 1 follows its IsAvailable. An index outside the child range disables all of them.
      int localIndex = SelectedIndex;
      List<IViewSpec> ChildChoices = GetCommChildren<IViewSpec>(false);

      for (int i = 0; i < ChildChoices.Count; i++)
      {
        IViewSpec child = ChildChoices[i];
        child.Enabled = child.IsAvailable && i == localIndex;
      }
    }

    protected override void refreshValues(ICommContext context)
    {
      base.refreshValues(context);
    }

    public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
    {
      // grab the events when they are send by me to modify the selected index and change the enable/disabled state of my children
      if (sender == this && args.CommandName == "GroupChoiceSelection")
      {
        // handle what to do when the selected index changes (and it is based on state and this can happen on the fly based on event command sequence) 
        Reset(args.Context, true);
        // Refresh follows reset so the shown values match the new enabled state, and both run
        // before the base handler sees the event.
        RefreshValues(args.Context, true);
      }
      base.HandleCommandEvent(sender, args);
    }

    public virtual void FireGroupChoiceSelection(string selectionId, bool fireEvent)
    {
      Dictionary<string, object> data = new Dictionary<string, object>();
      // ChoiceKey and ChoiceName are sent only when the proxy reports a checked entry; otherwise
      // the command carries an empty dictionary.
      if (ControlProxy.HasChecked)
      {
        data["ChoiceKey"] = ControlProxy.SelectedId;
        data["ChoiceName"] = ControlProxy.ViewSpec.Name;
      }

      string target = buildTarget("GroupChoiceSelection", CurrentContext);
      CommandEventArgs cData = new CommandEventArgs(
        "GroupChoiceSelection",
        target,
        CurrentContext,
        data,
        "",
        mode: CommandMode.Targeted
        );
      FireEvent(cData, fireEvent);
    }

    protected override void buildSpec(ICommContext context)
    {
      base.buildSpec(context);

      ColumnViewSpec colV = new ColumnViewSpec();
      colV.Name = "Column0";
      colV.ColumnType = ColumnSizeType.Absolute;
      // Added after base.buildSpec, so LabelColumnSize must be set before the build to take
      // effect.
      colV.ColumnSize = m_labelColumnSize;
      Add(colV);
      colV = new ColumnViewSpec();
      colV.Name = "Column1";
      colV.ColumnType = ColumnSizeType.Percent;
      colV.ColumnSize = 50;
      Add(colV);
    }
  }

}
