/*
 * Wraps a ContainerBrowser control as a layout proxy and connects it to the view spec. Editing a
 * child in the browser fires Checked on the spec through ActivateElement. A selection change
 * copies the browser's index into the proxy and then fires Selected. Reset builds a dictionary of
 * string pairs and pushes it, together with the proxy's SelectedIndex, into the browser; Refresh
 * and UpdateValues both go through Reset. A flag keeps the browser's two handlers from being
 * subscribed or removed twice across repeated AttachEvents and DetachEvents calls.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.Extensions;

namespace Welvoro.Comm.Gui.WinProxy
{
	public class ContainerBrowserWinProxy : LayoutWinProxy
	{
		#region Variables

		/// <summary>
		/// The same object as m_control, held with its concrete type so the browser's events and
		/// properties can be used without casting.
		/// </summary>
		private ContainerBrowser m_group;
		/// <summary>
		/// True while group_OnEditChild and group_OnSelectionChanged are subscribed to m_group;
		/// AttachEvents and DetachEvents check it so neither handler is added twice or removed when
		/// absent.
		/// </summary>
		bool m_contBrowserIsAttached = false;    // debugging

		#endregion

		#region Properties

		[System.ComponentModel.Category("DEBUG")]
		[System.ComponentModel.Description("Debugging information.")]
		public bool IsContainerBrowserAttached { get { return m_contBrowserIsAttached; } }
		public override bool CanHaveLabel { get { return false; } } 
		public override bool HasVisible { get { return true; } }
		public override bool HasEnabled { get { return true; } }
		public override bool HasExpanded { get { return false; } }
		public override bool HasChecked { get { return true; } }
		public override bool HasSelected { get { return true; } }
		public override bool HasTextFont { get { return true; } }
		public override bool HasTextColor { get { return true; } }

		#endregion
 
		#region UIProxyBase Implementation

		/// <summary>
		/// Creates the browser and makes it the proxy's control before the base construction step
		/// runs.
		/// </summary>
		protected override void constructControls()
		{
			m_group = new ContainerBrowser();
			m_control = m_group;
					
			base.constructControls();
		}

		/// <summary>
		/// Stretches the browser to fill its parent and captions it with the spec's label; the base
		/// initialization is not called here.
		/// </summary>
		protected override void initializeControls()
		{
			m_group.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
			m_group.Dock = DockStyle.Fill;
			m_group.Text = ViewSpec.Label;
			m_control = m_group;
		}
		#endregion

		#region IControlProxy Implementation

		/// <summary>
		/// Runs the base attach first, then subscribes to the browser's events only if CanAttach
		/// allows it and they are not already subscribed, marking the proxy active.
		/// </summary>
		public override void AttachEvents( ControlProxyMethods attacher  )
		{
			base.AttachEvents(attacher);
			if ( CanAttach() == true  )
			{
				if( !m_contBrowserIsAttached )
				{
					m_isActive = true;
					m_contBrowserIsAttached = true;
					m_group.EditChild += new OnEditChild(group_OnEditChild);
					m_group.SelectionChanged += new OnSelectionChanged(group_OnSelectionChanged);
				}
			}
		}

		/// <summary>
		/// Mirror of AttachEvents; removing a freshly created delegate works because delegates
		/// compare equal when they share the same target and method.
		/// </summary>
		public override void DetachEvents( ControlProxyMethods detacher )
		{
			base.DetachEvents(detacher);	
			if ( CanDetach() == true  )
			{
				if( m_contBrowserIsAttached )
				{
					m_isActive = false;
					m_contBrowserIsAttached = false;
					m_group.EditChild -= new OnEditChild(group_OnEditChild);
					m_group.SelectionChanged -= new OnSelectionChanged(group_OnSelectionChanged);
				}
			}
		}
		#endregion

		#region Event Handlers

		/// <summary>
		/// Any child edit in the browser is reported to the spec as Checked, via ActivateElement.
		/// </summary>
		private void group_OnEditChild(object sender, EventArgs args)
		{
			ActivateElement();
		}

		/// <summary>
		/// The index is copied before FireSelected so listeners that read SelectedIndex already see
		/// the new value.
		/// </summary>
		private void group_OnSelectionChanged(object sender, EventArgs args)
		{
			SelectedIndex = m_group.SelectedIndex;
			ViewSpec.FireSelected(true);
		}
		#endregion

		#region Control Proxy Interface Implementation

		/// <summary>
		/// Gives the child's raw control to the browser as its editor control; the cast throws
		/// InvalidCastException if RawControl is not a WinForms Control.
		/// </summary>
		public override void Add(IControlProxy child)
		{
			((ContainerBrowser)m_control).SetEditorControl((Control)child.RawControl);
		}

		public override void Refresh()
		{
			Reset();
		}

		public override void UpdateValues()
		{
			Reset();
		}

		/// <summary>
		/// Rebuilds the browser's data from scratch and reapplies the proxy's selected index, then
		/// asks the browser to redraw.
		/// </summary>
		public override void Reset()
		{
			List<object> tempList = new List<object>();
			object canSelectType = ((IContainerBrowserViewSpec)ViewSpec).CanSelectType;

			Dictionary<int, CBPair<string, string>> dict = new Dictionary<int, CBPair<string,string>>();
			
			int cntr = 0;
			int length = (tempList.Count-1);
			int linkerCount = 0;
			// Pairs consecutive list entries, keyed by a running counter: with 5 entries, length
			// is 4, so entries 0 and 1 become key 0 and entries 2 and 3 become key 1, and the odd
			// fifth entry is dropped.
			for( ; cntr < length; cntr += 2)
			{
				dict.Add(linkerCount++, new CBPair<string,string>((string)tempList[cntr],(string)tempList[cntr + 1]));
			}

			ContainerBrowser group = (ContainerBrowser)m_control;

			// The cast yields null only when m_control is null, in which case nothing is pushed.
			if( group != null)
			{
				group.Data = dict;
				group.SelectedIndex = SelectedIndex;
				group.RefreshControl();
			}
		}

		/// <summary>
		/// Always succeeds, firing Checked(true) on the spec.
		/// </summary>
		public override bool ActivateElement()
		{
			ViewSpec.FireChecked(true);
			return true;
		}

		#endregion
	}
}
