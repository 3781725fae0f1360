using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Interfaces;
using System;


namespace Welvoro.Comm.Gui.WinProxy
{
	/// <summary>
	/// Adapter for a group view: an inner panel holds the children, wrapped in a group box only
	/// when the view spec asks for a border.
	/// </summary>
	public class GroupWinProxy : LayoutWinProxy
	{
    private Panel m_layout;
    private ExtendedGroupBox m_group;

    public override bool HasPadding => false;

    public override bool HasDocking => false;

    public override bool CanHaveLabel
		{
      get { return true; }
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
    /// <summary>
    /// m_container is always the inner panel; m_control is the group box when bordered, otherwise
    /// the same panel.
    /// </summary>
    protected override void constructControls()
		{
      GroupViewSpec gvs = (GroupViewSpec) ViewSpec;
      m_layout = new Panel();
      // The suspend id is kept so DoLayout can resume this exact suspension; the group box
      // suspension is resumed without an id.
      m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_layout);
      m_layout.Name = ViewSpec.Name;
      m_layout.AutoSizeMode = AutoSizeMode.GrowAndShrink;

      m_container = m_layout;
      if (gvs.ShowBorder)
      {
        m_group = new ExtendedGroupBox();
        ControlUtilities.MonitoredSuspendLayout(m_group);
        m_group.AutoSizeMode = AutoSizeMode.GrowAndShrink;
        m_group.Name = "GroupBox_" + ViewSpec.Name;
        m_control = m_group;
      }
      else
      {
        m_control = m_layout;
      }

      // The base call runs after m_control and m_container are set, so it sees the final outer and
      // inner controls.
      base.constructControls();

		}

    protected override void initializeControls()
    {
      base.initializeControls();

      GroupViewSpec gvs = (GroupViewSpec) ViewSpec;

      if (gvs.ShowBorder)
      {
        // Auto-sized, the panel docks to the top rather than filling: Mono sizes an auto-sized group
        // box by its filling child's current bounds, so the box would grow on every layout.
        m_layout.Dock = ViewSpec.SetAutoSizeAtLayout ? DockStyle.Top : DockStyle.Fill;
        m_group.Dock = DockStyle.Fill;
        m_group.Text = ViewSpec.Label;
        m_group.FlatStyle = FlatStyle.Flat;
        m_group.AutoSize = false;
        // The panel is placed inside the group box only now, after base initialization, and fills
        // the box's client area.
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
        Control control = (Control) m_control;

        // An empty or null label leaves the current text untouched rather than clearing it.
        if (!String.IsNullOrEmpty(ViewSpec.Label))
        {
          control.Text = ViewSpec.Label;
        }
      }

      base.Refresh();
    }

    public override void Reset()
    {
      base.Reset();

      // If this group is part of an editor layout, override the default margin and
      // padding to provide visual separation without requiring additional spacer controls.
      // Otherwise, use the default group box margins.
      if (EditorLayout.Applies(ViewSpec))
      {
        editorSection();
      }
      else
      {
        GroupViewSpec gvs = (GroupViewSpec) ViewSpec;
        if (gvs.ShowBorder)
        {
          m_group.Margin = new Padding(5, 3, 3, 3);
          m_group.Padding = new Padding(6, 2, 10, 10); // Left, Top, Right, Bottom
          m_layout.Margin = new Padding(5, 5, 5, 5);
          m_layout.Padding = new Padding(2, 2, 2, 2);
        }
        else
        {
          m_layout.Margin = new Padding(5, 1, 3, 1); // Left, Top, Right, Bottom
        }
      }
    }

    // A group laid out as an editor section gets zero padding and margin; the spacing
    // between the groups comes from this value.
    const int SectionSpacing = 12;

    private void editorSection()
    {
      // Spacing is scaled to device units, so at 150% scaling the 12-unit gap becomes 18 pixels
      // and each side of a bordered group gets 9.
      int gap = DpiUnits.Px(m_layout, SectionSpacing);
      m_layout.Padding = Padding.Empty;
      m_layout.Margin = Padding.Empty;
      if (((GroupViewSpec) ViewSpec).ShowBorder)
      {
        m_group.Margin = new Padding(0, gap / 2, 0, gap / 2); // Left, Top, Right, Bottom. Only includes the spacing.
        m_group.Padding = new Padding(0, DpiUnits.Px(m_group, 6), 0, DpiUnits.Px(m_group, 4));
      }
      else
      {
        m_layout.Margin = new Padding(0, 0, 0, gap / 2); // The only spacing available is the bottom of the group.
      }
    }

    public override void DoLayout()
		{
      base.DoLayout();

      GroupViewSpec gvs = (GroupViewSpec) ViewSpec;

      // m_group is null for borderless groups; the resume call receives it in that case too.
      ControlUtilities.MonitoredResumeLayout(m_group);

      ControlUtilities.MonitoredResumeLayout(m_layout, m_suspendId);

		}
  }
}
