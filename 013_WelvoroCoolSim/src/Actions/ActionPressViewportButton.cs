/*
 * Presses a button on the toolbar of a 3D viewport in the Design window, or picks a standard view
 * from that toolbar's View button menu. FindViewport picks the viewport. It uses the last pressed
 * viewport if that one belongs to the Design window's ViewGrouping panel, otherwise the viewport
 * named "Primary", otherwise the first one found. Buttons are direct children of that viewport's
 * ViewportToolbar, looked up by name. The press, enable and check rules come from
 * ActionPressToolbarButton. When ViewName is set it takes precedence, and ButtonName is not used.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Specs;
using Welvoro.Comm.Graphics.ViewSpecs;
using System.Linq;

namespace Welvoro.CoolSim.Actions
{
	public class ActionPressViewportButton : ActionGuiCommand
	{
		protected string m_buttonName;
		protected string m_viewName;

		[StateProperty(FieldTypes.Text)]
		[Category("PressViewportButton"), Description("Name of the 3D view toolbar button to press.")]
		public virtual string ButtonName
		{
			get { return m_buttonName; }
			set { m_buttonName = value; }
		}

		[StateProperty(FieldTypes.Text)]
		[Category("PressViewportButton"), Description("Standard view to pick from the View button instead (Top, Bottom, Front, Back, Left, Right, Perspective).")]
		public virtual string ViewName
		{
			get { return m_viewName; }
			set { m_viewName = value; }
		}

		public ActionPressViewportButton()
		{
			m_commandKey = "PressViewportButton";
		}

		protected override void run(ICommBase caller, CommandEventArgs args)
		{
			doAction(string.Empty, string.Empty, caller, args);
		}

		protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
		{
			var application = args.Context.CurrentApplication;
			// The view branch always returns, so setting ViewName stops any ButtonName press even
			// if the view item is missing.
			if (!string.IsNullOrEmpty(m_viewName))
			{
				var viewButton = FindButton(application, "View");
				// CanPress repeats the lookup and rejects a View button that is missing, hidden or
				// disabled.
				if (CanPress(application, "View"))
				{
					// The menu item must match ViewName exactly, for example "Top", and is fired
					// only when it has a live control.
					var viewItem = viewButton.GetChildByName(m_viewName) as MenuItemViewSpec;
					if (viewItem != null && viewItem.ControlProxy != null)
						viewItem.FireChecked(true);
				}
				return;
			}

			var button = FindButton(application, m_buttonName);
			if (ActionPressToolbarButton.CanPress(button))
			{
				ActionPressToolbarButton.Press(button);
			}
		}

		public static bool CanPress(IApplicationComm application, string name)
		{
			return ActionPressToolbarButton.CanPress(FindButton(application, name));
		}

		public static bool IsChecked(IApplicationComm application, string name)
		{
			return ActionPressToolbarButton.IsChecked(FindButton(application, name));
		}

		public static GraphicsMainViewSpec FindViewport(IApplicationComm application)
		{
			// The null-conditional means a missing Design window manager gives null here, and so
			// no viewport.
			var viewports = ActionPressToolbarButton.FindDesignWinMan(application)?.GetChildByName("ViewGrouping") as PanelViewSpec;
			if (viewports == null)
				return null;
			var all = viewports.GetCommChildren<GraphicsMainViewSpec>(true);
			// LastPressed is shared across all viewports. It is used only when it belongs to this
			// grouping, so a viewport pressed elsewhere is passed over.
			var lastViewport = GraphicsViewportViewSpec.LastPressed?.GetCommParent<GraphicsMainViewSpec>();
			if (lastViewport != null && all.Contains(lastViewport))
				return lastViewport;
			// With viewports "Secondary" and "Primary" and no valid last press, "Primary" is
			// returned. With no viewports at all, the result is null.
			return all.FirstOrDefault(viewport => viewport.Name == "Primary") ?? all.FirstOrDefault();
		}

		public static ButtonViewSpec FindButton(IApplicationComm application, string name)
		{
			if (!string.IsNullOrEmpty(name))
			{
				var toolbar = FindViewport(application)?.GetChildByName("ViewportToolbar") as ToolBarViewSpec;
				if (toolbar != null)
					return toolbar.GetChildByName(name) as ButtonViewSpec;
			}
			return null;
		}
	}
}
