/*
 * Builds a hover-style popup form proxy whose contents sit in a panel, optionally wrapped in a
 * flat group box titled with the view spec's label. constructForm creates the HoverForm fully
 * transparent and makes it both the control and the container. constructControls points those same
 * fields at the group box or the panel, so the order in which the two run decides which one holds
 * them. The panel's layout is suspended at construction and resumed in DoLayout, after the group
 * box has been switched to auto-size.
 */
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Interfaces;
using System;

namespace Welvoro.Comm.Gui.WinProxy
{
	public class HoverFormWinProxy : FormWinProxy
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

    protected override void constructControls()
		{
      GroupViewSpec gvs = (GroupViewSpec) ViewSpec;
      m_layout = new Panel();
      m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_layout);
      m_layout.Name = ViewSpec.Name;
      m_layout.AutoSizeMode = AutoSizeMode.GrowAndShrink;

      m_container = m_layout;
      // Without a border no group box is created, so m_group stays null and the panel itself is
      // the control.
      if (gvs.ShowBorder)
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

    protected override void constructForm()
    {
      m_control = m_mainForm = new HoverForm()
      {
      };
      m_suspendId = ControlUtilities.MonitoredSuspendLayout(m_mainForm);
      m_mainForm.Opacity = 0;
      m_container = m_mainForm;
    }

    protected override void initializeControls()
    {
      base.initializeControls();

      GroupViewSpec gvs = (GroupViewSpec) ViewSpec;

      if (gvs.ShowBorder)
      {
        // The panel fills the group box and the box fills its parent. AutoSize stays off here and
        // is only turned on in DoLayout, once the contents are laid out.
        m_layout.Dock = DockStyle.Fill;
        m_group.Dock = DockStyle.Fill;
        m_group.Text = ViewSpec.Label;
        m_group.FlatStyle = FlatStyle.Flat;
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
        Control control = (Control) m_control;

        // An empty label leaves the control's existing text unchanged, such as the title set in
        // initializeControls.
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
      GroupViewSpec gvs = (GroupViewSpec) ViewSpec;
      // Bordered groups get margins on both the box and the inner panel, plus padding inside each;
      // borderless groups only get a panel margin.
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


    public override void DoLayout()
		{
      base.DoLayout();

      GroupViewSpec gvs = (GroupViewSpec) ViewSpec;

      // m_group exists only for bordered groups. Enabling AutoSize here lets the box size itself
      // to the laid-out panel before its layout resumes.
      if (m_group != null)
      {
        m_group.AutoSize = true;
      }
      ControlUtilities.MonitoredResumeLayout(m_group);

      ControlUtilities.MonitoredResumeLayout(m_layout, m_suspendId);

		}
  }
}
