/*
 * Wraps a WinForms ContextMenu whose MenuItem children become its entries. Reset copies the
 * inverse of the spec's Manual flag into m_addToControl. After the proxy joins its parent, the
 * menu is set as the parent control's ContextMenu, but only for a context-menu spec of
 * DynamicPosition type with that flag set. ActivateElement instead shows the menu over the
 * parent's control at the spec's Position.
 */
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Extensions;

namespace Welvoro.Comm.Gui.WinProxy
{
	public class ContextMenuWinProxy : WinFormsProxy
	{
		#region Variables

		/// <summary>
		/// Starts true and is overwritten on each Reset from the spec.
		/// </summary>
		bool m_addToControl = true; 

		#endregion

		#region Properties

		public virtual bool AddMenuToControl { get { return m_addToControl; } }
		public override bool CanHaveLabel { get { return false; } }
		public override bool HasVisible { get { return true; } }
		public override bool HasEnabled { get { return true; } }
		public override bool HasExpanded { get { return false; } }
		public override bool HasChecked { get { return false; } }
		public override bool HasSelected { get { return false; } }
		public override bool HasTextFont { get { return false; } }
		public override bool HasTextColor { get { return false; } }

		#endregion

		#region UIProxyBase Implementation

		/// <summary>
		/// The base runs first and m_control is replaced afterwards, so the menu ends up as the
		/// proxy's control.
		/// </summary>
		protected  override void constructControls()
		{
			base.constructControls();
			m_control = new ContextMenu();
		}

		protected override void initializeControls()
		{
		}
		#endregion

		#region IControlProxy Implementation

		/// <summary>
		/// Leaves the parent control untouched unless the spec's parent is a view spec and the spec
		/// is an IContextMenuViewSpec whose MenuType is DynamicPosition.
		/// </summary>
		public override void PostAddControlToParent(IControlProxy parent)
		{
			base.PostAddControlToParent(parent);
			ICommBase parentCB = ViewSpec.Parent;
			Control control = null;

			if (parentCB is IViewSpec)
			{
				if (ViewSpec is IContextMenuViewSpec)
				{
					if (((IContextMenuViewSpec)ViewSpec).MenuType != ContextMenuType.DynamicPosition)
					{
						return;
					}
				}
				else
				{
					return;
				}

				IControlProxy parentProxy = ((IViewSpec)parentCB).ControlProxy;
				if (parentProxy.RawControl is Control)
				{
					control = (Control)parentProxy.RawControl;
					// AddMenuToControl is the inverse of the spec's Manual value, set in Reset, so
					// attaching follows the spec once Reset has run.
					if (AddMenuToControl)
					{
						control.ContextMenu = (ContextMenu)m_control;
					}
				}
			}

		}
		#endregion

		#region Control Proxy Interface Implementation

		/// <summary>
		/// Only MenuItem children are added to the menu's items; every child, of any kind, is also
		/// handed to the base Add.
		/// </summary>
		public override void Add(IControlProxy child)
		{
			if (child.RawControl is MenuItem)
			{
				((ContextMenu)m_control).MenuItems.Add((MenuItem)child.RawControl);
			}
			base.Add(child);
		}

		/// <summary>
		/// Returns false without showing anything when the spec's parent is not a view spec or its
		/// proxy's raw control is not a Control.
		/// </summary>
		public override bool ActivateElement()
		{
			ContextMenu contextMenu = (ContextMenu)m_control;
			ICommBase parentCB = ViewSpec.Parent;
			Control control = null;


			if (parentCB is IViewSpec)
			{
				IControlProxy parentProxy = ((IViewSpec)parentCB).ControlProxy;
				if (parentProxy.RawControl is Control)
				{
					control = (Control)parentProxy.RawControl;
				}
			}

			if (control == null)
			{
				return false;
			}

			// Position is taken in the parent control's client coordinates; the cast throws if the
			// spec is not an IContextMenuViewSpec.
			contextMenu.Show(control, ((IContextMenuViewSpec)ViewSpec).Position);

			return true;
		}

		public override void Reset()
		{
			base.Reset();
			// A manual menu is not attached to the parent control and is only shown through
			// ActivateElement.
			m_addToControl = !((IContextMenuViewSpec)ViewSpec).Manual;
		}
		#endregion
	}
}
