/*
 * Presses a named button on the Design toolbar of the main graphics window, as a command action or
 * through its static helpers. The window manager is found by walking a fixed chain of named
 * children down from the application's Graphics system. Buttons are then matched among that
 * manager's ButtonViewSpec children by name and by a BuddyId equal to the manager's GUID. A button
 * can be pressed only when it exists, is visible and is enabled. ActionPressViewportButton reuses
 * CanPress, Press and IsChecked for viewport toolbar buttons.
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
using Welvoro.Comm.Graphics.ViewSpecs;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Specs;

namespace Welvoro.CoolSim.Actions
{
	public class ActionPressToolbarButton : ActionGuiCommand
	{
		protected string m_buttonName;

		[StateProperty(FieldTypes.Text)]
		[Category("PressToolbarButton"), Description("Name of the Design toolbar button to press.")]
		public virtual string ButtonName
		{
			get { return m_buttonName; }
			set { m_buttonName = value; }
		}

		public ActionPressToolbarButton()
		{
			// This key identifies the command; the button itself comes from ButtonName.
			m_commandKey = "PressToolbarButton";
		}

		protected override void run(ICommBase caller, CommandEventArgs args)
		{
			// The ids are empty because doAction ignores them and finds the button by ButtonName.
			doAction(string.Empty, string.Empty, caller, args);
		}

		protected override void doAction(string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args)
		{
			// CanPress returns false for a missing button, so Press never gets null here. Both
			// calls do their own FindButton lookup.
			if (CanPress(args.Context.CurrentApplication, m_buttonName))
			{
				Press(FindButton(args.Context.CurrentApplication, m_buttonName));
			}
		}

		public static bool CanPress(IApplicationComm application, string name)
		{
			return CanPress(FindButton(application, name));
		}

		public static void Press(ButtonViewSpec button)
		{
			// A toggle button with a live ToolStripButton is clicked through the control, so
			// WinForms runs its own click handling. Any other button, or a toggle without that
			// control, falls back to FirePressed(true) on the spec.
			if (button.CanToggle && button.ControlProxy != null)
			{
				var rawButton = button.ControlProxy.RawControl as ToolStripButton;
				if (rawButton != null)
				{
					rawButton.PerformClick();
					return;
				}
			}
			button.FirePressed(true);
		}

		public static bool IsChecked(ButtonViewSpec button)
		{
			if (button == null)
				return false;
			// The live control's state wins when a proxy exists. Without one, the spec's stored
			// Checked value is used, and a null button reads as unchecked.
			return button.ControlProxy == null ? button.Checked : button.ControlProxy.Checked;
		}

		public static bool CanPress(ButtonViewSpec button)
		{
			// A missing or hidden button is rejected before the enabled state is read. Enabled
			// then comes from the proxy when there is one, otherwise from the spec.
			if (button == null || !button.Visible)
				return false;

			return button.ControlProxy == null ? button.Enabled : button.ControlProxy.Enabled;
		}

		public static CoolSimGraphicsWinManViewSpec FindDesignWinMan(IApplicationComm application)
		{
			// The path is Graphics, RootSpec, MainGraphicsLink, Design, then Main Graphics. A step
			// that is missing or of the wrong type ends the walk with null.
			var graphicSystem = application.GetChildByName("Graphics") as IGuiSpecSystem;
			if (graphicSystem != null)
			{
				var root = graphicSystem.GetChildByName("RootSpec") as RootNodeViewSpec;
				if (root != null)
				{
					var mainLink = root.GetChildByName("MainGraphicsLink") as LinkRootViewSpec;
					if (mainLink != null)
					{
						var mainTab = mainLink.GetChildByName("Design") as TabViewSpec;
						if (mainTab != null)
						{
							return mainTab.GetChildByName("Main Graphics") as CoolSimGraphicsWinManViewSpec;
						}
					}
				}
			}

			return null;
		}

		public static ButtonViewSpec FindButton(IApplicationComm application, string name)
		{
			var winman = FindDesignWinMan(application);
			// A null or empty name, or a missing Design window manager, yields null without
			// searching.
			if (string.IsNullOrEmpty(name) || winman == null)
				return null;

			var buttons = winman.GetCommChildren<ButtonViewSpec>(true);
			foreach (var button in buttons)
			{
				// The BuddyId test keeps only buttons tied to this window manager, and the first
				// match in enumeration order is returned.
				if (button.Name == name && button.BuddyId == winman.GUID)
					return button;
			}
			return null;
		}
	}
}
