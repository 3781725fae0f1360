/*
 * Hosts child proxies as pages of a tab control, using a plain TabControl or a FlatTabControl as
 * TabsViewSpec.UseSimple decides. The tab control serves as both m_control and m_container, so the
 * base Add places children in it. After that, the first TabPage added becomes the selected tab.
 * Layout is suspended when the control is created and resumed in DoLayout with the saved id, and
 * Reset applies the spec's tab placement and right-to-left setting.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.Comm.Gui.WinProxy
{
	public class TabsWinProxy: LayoutWinProxy
	{
		protected  TabControl     m_tabs;

		#region ========  Attachable Trait Members

		public override bool CanHaveLabel
		{
			get
			{ 
				return false;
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

		public override bool CanSuspendLayoutUpdates
		{
			get {
				return false;
			}
		}
		#endregion

		#region ========  Control Construction

		protected override void constructControls()
		{
			base.constructControls();

			// The tab control is built only if the base call left m_control unset.
			if(m_control == null)
			{
				if(((TabsViewSpec) ViewSpec).UseSimple)
				{
					m_tabs      = new TabControl();
				}
				else
				{
					m_tabs      = new FlatTabControl();
				}

				m_suspendId = ControlUtilities.
					MonitoredSuspendLayout(m_tabs);

				m_control   = m_container = m_tabs;
			}
		}

		protected override void initializeControls()
		{
			// Multiline lets tabs wrap onto extra rows instead of scrolling.
			m_tabs.Multiline     = true;
			m_tabs.Name          = "CustomTabControl";

			base.initializeControls();
		}
		#endregion

		#region ========  Control Manipulations

		public override void Add(IControlProxy child)
		{
			base.Add(child);

			if(child.RawControl is TabPage &&
			   m_container is TabControl)
			{
				var tabControl = (TabControl) m_container;

				// Only the first page is selected automatically; later pages leave the current tab
				// unchanged, and children that are not TabPages are skipped here.
				if(tabControl.SelectedTab == null)
				{
					tabControl.SelectedTab =
						(TabPage) child.RawControl;
				}
			}
		}

		public override void Reset()
		{
			if(m_tabs != null)
			{
				var spec = (TabsViewSpec) ViewSpec;

				if(spec.ShowTabsAtBottom)
				{
					m_tabs.Alignment = TabAlignment.Bottom;
				}
				else
				{
					m_tabs.Alignment = TabAlignment.Top;
				}

				// RightToLeftLayout mirrors the tabs only when the control's RightToLeft is also
				// enabled.
				m_tabs.RightToLeftLayout = spec.IsRightToLeft;
			}

			base.Reset();
		}

		public override void DoLayout()
		{
			if(m_tabs != null)
			{
				ControlUtilities.MonitoredResumeLayout(m_tabs, m_suspendId);
			}

			base.DoLayout();
		}

		public override void Refresh()
		{
			base.Refresh();
		}

		public override void PostLayout()
		{
			base.PostLayout();
		}
		#endregion

		protected override void updateInspectionColors(List<object> objs)
		{}
	}
}
