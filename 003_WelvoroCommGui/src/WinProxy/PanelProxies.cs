/*
 * Provides proxies for layouts built at run time: a grid layout whose autosizing follows the
 * editor layout rule, and a panel proxy that can wrap its panel in a bordered group box. The panel
 * proxy keeps two controls. The inner panel is always the container, while the outer control is
 * the group box when the view spec asks for a border and the panel itself otherwise. Margins and
 * padding are applied in Reset, and both controls have their layout resumed in DoLayout before the
 * base layout pass runs.
 */
using System;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.ViewSpecs;
using System.Windows.Forms;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui.Utils;

namespace Welvoro.Comm.Gui.WinProxy
{
  // These controls are for creating a dynamic layout without perminant labels or visual tokens.


  public class DynamicGridLayoutWinProxy : GridLayoutWinProxy
  {
    protected override void initializeControls()
    {
      base.initializeControls();

      ExtendedTableLayoutPanel table_layout = (ExtendedTableLayoutPanel)m_control;
      // Autosizing is permitted again, and it is switched on only when EditorLayout.Applies holds
      // for this view spec.
      this.m_forceAutoSizeOff = false;
      table_layout.AutoSize = EditorLayout.Applies(ViewSpec);
      ((TableLayoutPanel)m_container).AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
    }
  }
  ///////////////////////////////////////////////////////////////////////
  // The GrongBox provides its control a border. 
  ///////////////////////////////////////////////////////////////////////
  public class DynamicPropertyGridWinProxy : WinFormsProxy
  {
    /// <summary>
    /// Always the container that holds the child controls.
    /// </summary>
    private Panel m_layout;
    /// <summary>
    /// Created only when the view spec shows a border; otherwise it stays null.
    /// </summary>
    private ExtendedGroupBox m_group;

    #region Properties
    public override bool HasPadding
    { 
      get { return false; }
    }

    public override bool HasDocking
    {
      get { return false; }
    }

    ////////////////////////////////////////////////////////////////////////
    // Usually the container does not have a label with the EditorSegment
    // proxies, but in this special case we keep the label property here.
    //
    // This is required for initial layout calculation.
    ////////////////////////////////////////////////////////////////////////
    public override bool CanHaveLabel
    {
      get
      {
        return true;
      }
    }
    public override bool HasVisible
    {
      get
      {
        return true;
      }
    }

    public override bool HasEnabled
    {
      get
      {
        return true;
      }
    }

    public override bool HasExpanded
    {
      get
      {
        return false;
      }
    }

    public override bool HasChecked
    {
      get
      {
        return false;
      }
    }

    public override bool HasSelected
    {
      get
      {
        return false;
      }
    }

    public override bool HasTextFont
    {
      get
      {
        return true;
      }
    }

    public override bool HasTextColor
    {
      get
      {
        return true;
      }
    }
    #endregion //Properties

    protected override void constructControls()
    {
      // The view spec must be a GroupViewSpec, or this cast throws.
      GroupViewSpec spec = (GroupViewSpec)ViewSpec;
      m_layout = new Panel();
      m_layout.Name = ViewSpec.Name;
      m_layout.AutoSizeMode = AutoSizeMode.GrowAndShrink;
      m_container = m_layout;
      // With a border, the group box is the outer control and initializeControls places the panel
      // inside it; without a border, the panel is both the control and the container.
      if (spec.ShowBorder)
      {
        m_group = new ExtendedGroupBox();
        m_group.AutoSizeMode = AutoSizeMode.GrowAndShrink;
        m_group.Name = "GroupBox_" + ViewSpec.Name;
        m_control = m_group;
      }
      else
      {
        m_control = m_layout;
      }

      base.constructControls();
    }

    protected override void initializeControls()
    {
      base.initializeControls();
      GroupViewSpec spec = (GroupViewSpec)ViewSpec;
      if (spec.ShowBorder)
      {
        m_layout.Dock = DockStyle.Fill;
        m_group.Dock = DockStyle.Fill;
        m_group.Text = spec.Label;
        m_group.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
        // The group box does not autosize: it fills its parent, and the panel fills the group box.
        m_group.AutoSize = false;
        m_group.Controls.Add(m_layout);
      }
      else
      {
        m_control = m_layout;
      }
    }

    public override void AddedToParent(IControlProxy parent)
    {
      base.AddedToParent(parent);
    }

    public override void Refresh()
    {
      if (m_control is Control)
      {
        Control c = (Control)m_control;
        // An empty label leaves the control's text unchanged; with a border, the control is the
        // group box, so the label becomes its caption.
        if (!String.IsNullOrEmpty(ViewSpec.Label))
        {
          c.Text = ViewSpec.Label;
        }
      }
      base.Refresh();
    }

    public override void Reset()
    {
      base.Reset();
      GroupViewSpec spec = (GroupViewSpec)ViewSpec;
      if (spec.ShowBorder)
      {
        // With a border, the group box gets margins of 5,3,3,3 and padding of 6,2,10,10, and the
        // inner panel gets 5 for every margin and 2 for every padding side. Without a border, only
        // the panel margin of 5,1,3,1 is set.
        m_group.Margin = new Padding(5, 3, 3, 3);
        m_group.Padding = new Padding(6, 2, 10, 10);
        m_layout.Margin = new Padding(5, 5, 5, 5);
        m_layout.Padding = new Padding(2, 2, 2, 2);
      }
      else
      {
        m_layout.Margin = new Padding(5, 1, 3, 1);
      }
    }

    public override void DoLayout()
    {
      GroupViewSpec spec = (GroupViewSpec)ViewSpec;

      // Both the group box and the panel have their layout resumed before the base layout pass.
      ControlUtilities.MonitoredResumeLayout(m_group);
      ControlUtilities.MonitoredResumeLayout(m_layout);

      base.DoLayout();
    }    
  }
}
