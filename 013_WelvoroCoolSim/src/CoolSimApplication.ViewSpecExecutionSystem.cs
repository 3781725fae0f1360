/*
 * Builds the action system that adds dynamic child elements to view specs.
 * createViewSpecExecutionSystem creates one ViewSpecExecutionContainer per view-spec type and
 * gives each a single AddNewObjectCommand. Each command inserts a new menu item or separator under
 * the object named by $(ViewSpecContainer). Every container is flagged to play its passed actions
 * when run. The menu and menu-item containers are gated by expressions on $(CommandKey), while the
 * tree, viewport and message-table containers have none.
 */
namespace Welvoro.CoolSim
{
	using System;
	using System.Windows.Forms;
	using Welvoro.Comm.Base;
	using Welvoro.Comm.Graphics.Interfaces;
	using Welvoro.Comm.Gui.ViewSpecs;
	using Welvoro.Comm.Containers;
	using Welvoro.Comm.Context;
	using Welvoro.Comm.Commands;
	using Welvoro.Comm.Graphics.ViewSpecs;
	using Welvoro.Comm.Expressions;
	using Welvoro.CoolSim.ExecutionContainers;
	using Welvoro.CoolSim.Extensions;

	public partial class CoolSimApplication : MainApplicationComm, IEngineHolder
	{
		/// <summary>
		/// ForObjectType and NewObjectType hold fully qualified class names as plain strings, so
		/// renaming a view-spec class is not caught by the compiler and these strings must be
		/// updated by hand.
		/// </summary>
		protected Welvoro.Comm.Extensions.IExecutionContainerSystem createViewSpecExecutionSystem(Welvoro.Comm.Context.ICommContext context)
		{
			// All six containers built below are added to this one system, and it is the value the
			// method returns.
			ViewSpecBuilderActionSystem viewSpecActionSys = new ViewSpecBuilderActionSystem() { Name = "ItemViewSpecs" };
			ViewSpecExecutionContainer tvContainer = new ViewSpecExecutionContainer() { Name = "TreeSelection", ForObjectType = "Welvoro.Comm.Gui.ViewSpecs.TreeItemViewSpec" };
			viewSpecActionSys.Add(tvContainer);
			// Tree items get a menu item added under them with no condition, unlike menus and menu
			// items further down.
			tvContainer.PlayActionsOnRun = true;
			// NewObjectParentPath is a variable reference, so the new item's parent is whatever
			// $(ViewSpecContainer) resolves to at run time. Every command in this method uses the
			// same path and the same position value of -1.
			AddNewObjectCommand menuOnTreeItem = new AddNewObjectCommand() { Name = "NewMenuItemOnTreeItem", NewObjectParentPath = "$(ViewSpecContainer)", NewObjectPosition = -1, NewObjectType = "Welvoro.Comm.Gui.ViewSpecs.MenuItemViewSpec", NewObjectName = "NewDynamicMenuItem_ForTree" };
			tvContainer.PassedActions.Add(menuOnTreeItem);

			ViewSpecExecutionContainer menuContainer = new ViewSpecExecutionContainer() { Name = "Menu", ForObjectType = "Welvoro.Comm.Gui.ViewSpecs.MenuViewSpec", PlayActionsOnRun = true };
			// The command runs only when $(CommandKey) differs from the literal text "Null". The
			// left operand uses VariableReplacementOnly, and the right operand keeps the default
			// render type.
			menuContainer.Expression = new ExpressionNotEqual()
			{
				Left = new ExpressionValue()
				{
					ValueType = ValueRenderType.VariableReplacementOnly,
					Value = "$(CommandKey)"
				},
				Right = new ExpressionValue()
				{
					Value = "Null"
				}
			};
			viewSpecActionSys.Add(menuContainer);
			AddNewObjectCommand menunOnMenu = new AddNewObjectCommand() { Name = "NewMenuItemUnderMenu", NewObjectParentPath = "$(ViewSpecContainer)", NewObjectPosition = -1, NewObjectType = "Welvoro.Comm.Gui.ViewSpecs.MenuItemViewSpec", NewObjectName = "NewDynamicMenuItem_ForMenu" };
			menuContainer.PassedActions.Add(menunOnMenu);

			ViewSpecExecutionContainer menuItemContainer = new ViewSpecExecutionContainer() { Name = "MenuItem", ForObjectType = "Welvoro.Comm.Gui.ViewSpecs.MenuItemViewSpec", PlayActionsOnRun = true };
			// Menu items use the same test as menus, so a nested item is added under a menu item
			// only when it carries a command key.
			menuItemContainer.Expression = new ExpressionNotEqual()
			{
				Left = new ExpressionValue()
				{
					ValueType = ValueRenderType.VariableReplacementOnly,
					Value = "$(CommandKey)"
				},
				Right = new ExpressionValue()
				{
					Value = "Null"
				}
			};
			viewSpecActionSys.Add(menuItemContainer);
			AddNewObjectCommand menuOnMenuItem = new AddNewObjectCommand() { Name = "NewMenuItemUnderMenuItem", NewObjectParentPath = "$(ViewSpecContainer)", NewObjectPosition = -1, NewObjectType = "Welvoro.Comm.Gui.ViewSpecs.MenuItemViewSpec", NewObjectName = "NewDynamicMenuItem_ForMenuItem" };
			menuItemContainer.PassedActions.Add(menuOnMenuItem);

			// This second container also targets MenuViewSpec, but uses ExpressionEqual on the
			// same operands. A menu therefore gets a menu item through the container above when
			// $(CommandKey) is not "Null", and a separator through this one when it is.
			ViewSpecExecutionContainer menuSeparatorContainer = new ViewSpecExecutionContainer() { Name = "SeparatorMenuItem", ForObjectType = "Welvoro.Comm.Gui.ViewSpecs.MenuViewSpec", PlayActionsOnRun = true };
			menuSeparatorContainer.Expression = new ExpressionEqual()
			{
				Left = new ExpressionValue()
				{
					ValueType = ValueRenderType.VariableReplacementOnly,
					Value = "$(CommandKey)"
				},
				Right = new ExpressionValue()
				{
					Value = "Null"
				}
			};
			viewSpecActionSys.Add(menuSeparatorContainer);
			AddNewObjectCommand separatorUnderMenu = new AddNewObjectCommand() { Name = "NewSeparatorUnderMenu", NewObjectParentPath = "$(ViewSpecContainer)", NewObjectPosition = -1, NewObjectType = "Welvoro.Comm.Gui.ViewSpecs.SeparatorViewSpec", NewObjectName = "NewDynamicSeparator_ForMenu" };
			menuSeparatorContainer.PassedActions.Add(separatorUnderMenu);

			// Graphics viewports and message tables, like tree items, have no expression, and each
			// gets a MenuItemViewSpec added under it.
			ViewSpecExecutionContainer graphicsViewportContainer = new ViewSpecExecutionContainer() { Name = "GraphicsViewport", ForObjectType = "Welvoro.Comm.Graphics.ViewSpecs.GraphicsViewportViewSpec", PlayActionsOnRun = true };
			viewSpecActionSys.Add(graphicsViewportContainer);
			AddNewObjectCommand menuOnGraphicsViewport = new AddNewObjectCommand() { Name = "NewMenuOnGraphicsViewport", NewObjectParentPath = "$(ViewSpecContainer)", NewObjectPosition = -1, NewObjectType = "Welvoro.Comm.Gui.ViewSpecs.MenuItemViewSpec", NewObjectName = "NewDynamicMenuItem_ForGraphicsViewport" };
			graphicsViewportContainer.PassedActions.Add(menuOnGraphicsViewport);

			ViewSpecExecutionContainer messageTableContainer = new ViewSpecExecutionContainer() { Name = "MessageTable", ForObjectType = "Welvoro.Comm.Gui.ViewSpecs.MessageTableViewSpec",  PlayActionsOnRun = true };
			viewSpecActionSys.Add(messageTableContainer);
			AddNewObjectCommand menuOnMessageTable = new AddNewObjectCommand() { Name = "NewMenuItemOnMessageTable", NewObjectParentPath = "$(ViewSpecContainer)", NewObjectPosition = -1, NewObjectType = "Welvoro.Comm.Gui.ViewSpecs.MenuItemViewSpec", NewObjectName = "NewDynamicMenuItem_ForMessageTable" };
			messageTableContainer.PassedActions.Add(menuOnMessageTable);

			
			// Nothing here runs the containers; the caller receives the system with all six
			// already filled.
			return viewSpecActionSys;
		}
	}
}
