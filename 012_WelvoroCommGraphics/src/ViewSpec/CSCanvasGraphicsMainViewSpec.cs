/*
 * Builds a panel holding one graphics viewport that fills the panel, with a toolbar docked above
 * it that carries a "View" selection button. buildSpec creates the viewport, toolbar and button
 * only on its first call; later calls just reapply InitialView, lighting and toolbar visibility to
 * the existing pieces. The GUID of each orientation menu item is kept in m_orientationMap, so
 * buildSpec and refreshValues can mark the entry for InitialView as the button's selection.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Graphics.ViewSpecs;

using System.Windows.Forms;
using Welvoro.Graphics.Interfaces;

namespace Welvoro.Comm.Graphics.ViewSpec
{
	/// <summary>
	/// CSCanvasGraphicsMainViewSpec class.
	/// Viewspec that owns the toolbar and graphicsViewport.
	/// </summary>
	public class CSCanvasGraphicsMainViewSpec : PanelViewSpec
	{
		#region Attributes

		private bool m_showToolbar;

		/// <summary>
		/// Maps an orientation to the GUID of its menu item under the View button; it is filled in
		/// buildSpec and read in refreshValues to pick the selected entry.
		/// </summary>
		private Dictionary<StandardView, String> m_orientationMap;
		private ToolBarViewSpec m_toolbar;
		private GraphicsViewportViewSpec m_view;
		private StandardView m_initialView;

		private ButtonViewSpec m_toggleTextButton;

		#endregion Attributes

		#region Properties

		/// <summary>
		///If true, show the toolbar.
		/// </summary>
		[Category("GraphicsWinManViewSpec")]
		[Description("If true, show the toolbar.")]
		[StatePropertyAttribute(FieldTypes.Boolean)]
		public bool ShowToolbar
		{
			get { return m_showToolbar; }
			set { m_showToolbar = value; }
		}

		/// <summary>
		///The initial view type.
		/// </summary>
		[Category("GraphicsViewportViewSpec")]
		[Description("The initial view type.")]
		[StatePropertyAttribute(FieldTypes.Text)]
		public StandardView InitialView
		{
			get { return m_initialView; }
			set { m_initialView = value; }
		}
		#endregion Properties

		public CSCanvasGraphicsMainViewSpec() : base()
		{
			m_type = ControlTypes.Panel;

			//Init attributes
			m_initialView = StandardView.Top;
			m_showToolbar = true;

			AppliersRunAt = "RefreshValues";
			AppliersPullAt = "DoLayout";

			m_orientationMap = new Dictionary<StandardView, string>();
		}

		//virtual function so can be overgiven by user
		protected virtual GraphicsViewportViewSpec getViewportViewSpec(ICommContext context)
		{
			// Hook for derived classes to supply their own viewport type; buildSpec calls it only
			// while m_view is still null.
			return new GraphicsViewportViewSpec();
		}

		//Setup the form
		protected override void buildSpec(ICommContext context)
		{
			//Viewport
			bool viewportAlreadyExisted = (m_view != null);
			// A non-null m_view means an earlier buildSpec already ran, so creation and Add happen
			// once while the settings below are reapplied on every call.
			if (m_view == null)
			{
				m_view = getViewportViewSpec(context);
				m_view.Name = "Viewport";
			}
			m_view.InitialView = InitialView;
			// Lighting is on only for the Perspective view; e.g. InitialView Top gives HasLighting
			// false.
			m_view.HasLighting = InitialView == StandardView.Perspective;
			m_view.Dock = AlignmentTypes.DockFill;
			m_view.FireViewUpdatedEvent(true);

			// The toolbar is created only together with the viewport, so on later calls m_toolbar
			// already refers to the one added the first time.
			if (!viewportAlreadyExisted)
			{
				Add(m_view);

				//Toolbar
				m_toolbar = new ToolBarViewSpec();
				m_toolbar.Name = "ViewportToolbar";
			}
			m_toolbar.Visible = ShowToolbar;
			m_toolbar.Dock = AlignmentTypes.DockTop;

			//populate only once
			if (!viewportAlreadyExisted)
			{
				// Only Top is put in the orientation map. Any other InitialView leaves the
				// selection unset.
				Add(m_toolbar);

				//The 'View' stuff
				m_orientationMap.Clear();

				ButtonViewSpec svButton = new ButtonViewSpec();
				svButton.Name = "View";
				svButton.Tooltip = "Standard Views";
				svButton.ResourceId = "viewSelect.Image";
				// BuddyId ties the View button to the viewport's GUID, and each menu item's
				// BuddyId ties it to the button.
				svButton.BuddyId = m_view.GUID;
				svButton.IsSelectionButton = true;
				svButton.HasImage = true;
				m_toolbar.Add(svButton);

				//Top - default orientation
				MenuItemViewSpec topItem = new MenuItemViewSpec();
				topItem.Label = "Top";
				topItem.Name = "Top";
				topItem.BuddyId = svButton.GUID;
				svButton.Add(topItem);

				m_orientationMap[StandardView.Top] = topItem.GUID;
				string selectedId;
				// TryGetValue leaves the selection unset when InitialView has no entry; with only
				// Top stored, InitialView Perspective selects nothing.
				if (m_orientationMap.TryGetValue(InitialView, out selectedId))
					svButton.SelectedId = selectedId;
			}
		}

		//refresh all the GuiSpecs
		protected override void refreshValues(ICommContext context)
		{
			string selectedId;
			// m_toolbar is null until buildSpec has run, and the lookup key "View" must match the
			// button name set there.
			if (m_toolbar != null && m_toolbar.Contains("View")
				&& m_orientationMap.TryGetValue(InitialView, out selectedId))
			{
				((ButtonViewSpec)m_toolbar["View"]).SelectedId
					= selectedId;
			}
			base.refreshValues(context);
		}

		//Handle commands for changing data
		public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
		{
			base.HandleCommandEvent(sender, args);
		}

		//InitializeSpec 
		public override void InitializeSpec(ICommContext context, bool recurse)
		{
			context.CurrentApplication.GetDataSystem(context).AddDataItem("ViewUpdated",
							 "GraphicsMainView", this.GUID, context);
			base.InitializeSpec(context, recurse);
		}

		protected virtual GraphicsViewportViewSpec getViewPort(StandardView orientation)
		{
			return new GraphicsViewportViewSpec()
			{
				InitialView = orientation,
				HasLighting = false
			};
		}
	}
}
