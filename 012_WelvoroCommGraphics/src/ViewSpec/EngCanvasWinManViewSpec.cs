/*
 * Manages the graphics work area: a view panel, a large main toolbar, a small secondary toolbar
 * with home, fit, text, undo and redo buttons, and, for the primary instance, a hidden second form
 * holding another instance of this class. buildSpec lays out the fixed pieces. updateSpec rebuilds
 * the view panel for the current Layout only when its first view no longer matches it. applyValues
 * shows the second form once HasSecondLayout is set and more than one screen exists. refreshValues
 * and the nested SecondWindow keep HasSecondLayout and the layout buttons in step when the second
 * form opens or closes.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.ViewSpecs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.Graphics.Interfaces;
using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace Welvoro.Comm.Graphics.ViewSpec
{
	public class EngCanvasWinManViewSpec : PanelViewSpec, IGraphicsManager
	{
		#region Attributes

		protected GraphicsWindowLayouts m_layout;
		protected ToolBarViewSpec m_toolbar;
		/// <summary>
		/// Form meant for the second monitor; it is created only when IsPrimaryLayout is true, so
		/// it stays null on the nested instance.
		/// </summary>
		protected FormViewSpec m_secondLayout;

		protected ButtonViewSpec m_twoMon;
		protected ButtonViewSpec m_singleViewButton;
		protected ButtonViewSpec m_dualViewButton;

		/// <summary>
		/// The viewport made by the latest updateSpec rebuild; it is replaced each time the view
		/// panel is rebuilt.
		/// </summary>
		protected GraphicsViewportViewSpec view;

		protected bool m_isDocked;
		protected bool m_showToolbar;
		protected bool m_isPrimaryLayout;
		protected bool m_hasSecondLayout;

		protected ToolBarViewSpec m_secToolbar;
		protected PanelViewSpec m_viewPanel;

		#endregion Attributes

		#region Properties

		[Category("GraphicsWinManViewSpec")]
		[Description("The layout type.")]
		[StatePropertyAttribute(FieldTypes.Text)]
		public GraphicsWindowLayouts Layout
		{
			get { return m_layout; }
			set { m_layout = value; }
		}

		[Category("GraphicsWinManViewSpec")]
		[Description("If true, the layout is docked.")]
		[StatePropertyAttribute(FieldTypes.Boolean)]
		public bool IsDocked
		{
			get { return m_isDocked; }
			set { m_isDocked = value; }
		}

		[Category("GraphicsWinManViewSpec")]
		[Description("If true, the layout is docked.")]
		[StatePropertyAttribute(FieldTypes.Boolean)]
		public bool IsPrimaryLayout
		{
			get { return m_isPrimaryLayout; }
			set { m_isPrimaryLayout = value; }
		}

		[Category("GraphicsWinManViewSpec")]
		[Description("If true, there is a second workarea.")]
		[StatePropertyAttribute(FieldTypes.Boolean)]
		public bool HasSecondLayout
		{
			get { return m_hasSecondLayout; }
			set { m_hasSecondLayout = value; }
		}

		[Category("GraphicsWinManViewSpec")]
		[Description("If true, show the toolbar.")]
		[StatePropertyAttribute(FieldTypes.Boolean)]
		public bool ShowToolbar
		{
			get { return m_showToolbar; }
			set { m_showToolbar = value; }
		}

		#endregion Properties

		public EngCanvasWinManViewSpec() : base()
		{
			m_type = ControlTypes.GraphicsWindowManager;

			//Init attributes
			m_layout = GraphicsWindowLayouts.OneWindow;
			m_isDocked = true;
			m_showToolbar = true;

			m_isPrimaryLayout = true;
			m_hasSecondLayout = false;

			// Both settings are comma-separated name lists; Layout, ShowToolbar and
			// HasSecondLayout are the properties named for the appliers.
			this.AppliersRunAt = "PostRebuild,UpdateSpec";
			this.ApplierProperties = "Layout,ShowToolbar,HasSecondLayout";
			this.Dock = AlignmentTypes.DockFill;
		}
		//Virtual functions for derived classes
		protected virtual void addCustomBuild(ICommContext context)
		{ }
		protected virtual void addCustomBuild2(ICommContext context)
		{ }

		protected virtual void RefreshPreferences(ICommContext context)
		{ }

		protected override void refreshSpecProperties(ICommContext context)
		{
		}

		protected override void closeOut(ICommContext context)
		{
			base.closeOut(context);
		}

		//Setup the form
		protected override void buildSpec(ICommContext context)
		{
			// Removes earlier view specs first, so buildSpec can run again without duplicating
			// children.
			this.Clear<IViewSpec>();

			if (IsPrimaryLayout)//has one secondlayout with two window
			{
				// The form is built hidden at opacity zero; applyValues later makes it visible
				// when a second layout is wanted and more than one screen is found.
				m_secondLayout = new SecondWindow();
				m_secondLayout.Name = "SecondLayout";
				m_secondLayout.Visible = false;
				
				m_secondLayout.ShowInTaskbar=true;
				m_secondLayout.Opacity=0.0f;
				m_secondLayout.IsPrimaryScreen=false;
				m_secondLayout.AppliersRunAt = "PostRebuild,UpdateSpec";

				EngCanvasWinManViewSpec winMain = (EngCanvasWinManViewSpec)	CommFactory.GetComm(FullType);
				winMain.Name = "WinMain2";
				// The nested instance is marked non-primary so its own buildSpec skips this block;
				// without that, each build would create another second window inside the last.
				winMain.IsPrimaryLayout = false;
				winMain.Layout = GraphicsWindowLayouts.OneWindow;

				m_secondLayout.Add(winMain);

				Add(m_secondLayout);
			}

			////viewGrouping
			m_viewPanel = new PanelViewSpec() { Name = "ViewGrouping", Dock = AlignmentTypes.DockFill };
			Add(m_viewPanel);
			//////mainToolbar
			m_toolbar = new ToolBarViewSpec();
			m_toolbar.Name = "MainToolbar";
			m_toolbar.IsSmallSize = false;
			m_toolbar.Visible = ShowToolbar;
			m_toolbar.Dock = AlignmentTypes.DockTop;
			Add(m_toolbar);

			//This thing goes between main and viewgroup so it has custom build.
			addCustomBuild(context);

			////toolbar
			m_secToolbar = new ToolBarViewSpec();
			m_secToolbar.Name = "SecToolbar";
			m_secToolbar.IsSmallSize = true;
			m_secToolbar.Visible = ShowToolbar;
			m_secToolbar.Dock = AlignmentTypes.DockTop;

			// Each button's BuddyId is this spec's GUID, which ties these buttons to this window
			// manager rather than to a viewport.
			ButtonViewSpec homeButton = new ButtonViewSpec()
			{
				Name = "Home Position",
				Tooltip = "Home View",
				ResourceId = "homeButton.Image",
				BuddyId = this.GUID,
				CanToggle = false,
				HasImage = true
			};
			m_secToolbar.Add(homeButton);

			ButtonViewSpec fitToViewButton = new ButtonViewSpec()
			{
				Name = "Fit to Window",
				Tooltip = "Fit to Window",
				ResourceId = "fitButton.Image",
				BuddyId = this.GUID,
				CanToggle = false,
				HasImage = true
			};
			m_secToolbar.Add(fitToViewButton);

			ButtonViewSpec m_toggleTextButton = new ButtonViewSpec()
			{
				Name = "Toggle Text Display",
				Tooltip = "Object Names",
				ResourceId = "toggleTextButton.Image",
				BuddyId = this.GUID,
				CanToggle = true,
				HasImage = true
			};
			m_secToolbar.Add(m_toggleTextButton);


			ButtonViewSpec undoButton = new ButtonViewSpec()
			{
				Name = "Undo",
				Tooltip = "Undo",
				ResourceId = "Undo.png",
				BuddyId = this.GUID,
				CanToggle = false,
				HasImage = true
			};
			m_secToolbar.Add(undoButton);

			ButtonViewSpec redoButton = new ButtonViewSpec()
			{
				Name = "Redo",
				Tooltip = "Redo",
				ResourceId = "Redo.png",
				BuddyId = this.GUID,
				CanToggle = false,
				HasImage = true
			};
			m_secToolbar.Add(redoButton);

		}

		protected override void rebuild(ICommContext context)
		{
			base.rebuild(context);

		}

		protected override void updateSpec(ICommContext context)
		{
			//Only rebuild view if (1st time no viewArea) or (total control mismatch) or (viewArea is different)
			base.updateSpec(context);
			// skip moves the index past a StateApplierContainer at the front of the view panel, so
			// m_viewPanel[skip] is the first view.
			int skip = 0;
			if (m_viewPanel[0] is StateApplierContainer)
			{
				skip = 1;
			}
			if (m_viewPanel.Count != skip)
			{
				// The early return keeps the current views only when the first view's name equals
				// the Layout name. For example, a splitter named "TwoWindowsVertical" is kept
				// under that Layout. With OneWindow the comparison is "OneWindow" against
				// "Primary", so that layout is rebuilt on each call.
				if (Layout != GraphicsWindowLayouts.OneWindow || m_viewPanel[skip].Name == "Primary")
				{
					if (Layout.ToString() == m_viewPanel[skip].Name)
					{
						return;
					}
				}
			}
			//Otherwise, need to rebuild things.
			foreach (ICommBase comm in new List<ICommBase>(m_viewPanel))
			{
				// The loop walks a copy of the children, so the panel's own list is not enumerated
				// while each child is closed; view specs get PrepareForCloseOut before CloseOut.
				if(comm is IViewSpec)
				{
					((IViewSpec)comm).PrepareForCloseOut(context);
				}
				comm.CloseOut(context);
			}
			m_viewPanel.Clear<IViewSpec>();

			HasMultipleMonitors(context);

			// A fresh viewport is made on each rebuild; only the OneWindow case adds it to the
			// panel.
			view=new GraphicsViewportViewSpec();

			switch (Layout)
			{
				case Welvoro.Comm.Graphics.Interfaces.GraphicsWindowLayouts.OneWindow:
					 m_viewPanel.Add(view);
					view.Dock = AlignmentTypes.DockFill;
					view.InitialView = StandardView.Top;
					view.IsOrtho = true;
					break;

				case Welvoro.Comm.Graphics.Interfaces.GraphicsWindowLayouts.TwoWindowsVertical:
					// The splitter is named after the Layout so the next updateSpec can recognise
					// it and return early.
					SplitterViewSpec splitter = new SplitterViewSpec()
					{
						Name = Layout.ToString(),
						IsHorizontal = false
					};
					m_viewPanel.Add(splitter);

					// Both panes are CSCanvasGraphicsMainViewSpec panels from getViewport, each
					// starting in the Top view; derived classes can override getViewport to change
					// them.
					CSCanvasGraphicsMainViewSpec offScreenViewport =

					getViewport(StandardView.Top,

								   "Primary");
					splitter.Add(offScreenViewport);

					splitter.Add(getViewport(StandardView.Top, "Secondary"));

					break;

			}
			// The new first view is built and initialised before the whole panel is updated,
			// rebuilt and has its controls initialised, in that order.
			IViewSpec activeViewSpec = (IViewSpec)m_viewPanel[skip];
			activeViewSpec.BuildSpec(context,true);
			activeViewSpec.InitializeSpec(context, true);
			m_viewPanel.UpdateSpec(context, true);
			m_viewPanel.Rebuild(context, true);
			m_viewPanel.InitializeControl(context, true);

		}
		protected override void initializeSpec(ICommContext context)
		{
			base.initializeSpec(context);

			// Only the primary instance registers the title-change and app-up data items, so the
			// nested instance in the second window does not register them again.
			if (IsPrimaryLayout)
			{
				IDataSystem dSystem = context.CurrentApplication.GetDataSystem(context);
				dSystem.AddDataItem("AppForm.TitleChange", "PrimaryGraphics",
					this.GUID, context);
				dSystem.AddDataItem("AppIsUp", "PrimaryGraphics",
					this.GUID, context);
			}
		}

		public override void initializeControl(ICommContext context)
		{
			base.initializeControl(context);
		}


		protected override void refreshValues(ICommContext context)
		{
			base.refreshValues(context);

			// While a second layout is open, the single and dual view buttons are disabled and
			// applyValues may show the second form; otherwise both are enabled again.
			if (m_twoMon != null && IsPrimaryLayout)
			{
				bool hasMany = HasMultipleMonitors(context);

				// The two-monitor button is enabled only with more than one screen; e.g. one
				// screen gives Enabled false.
				m_twoMon.Enabled = hasMany;

				m_twoMon.Checked = HasSecondLayout;

				m_twoMon.Reset(context, true);
				m_twoMon.RefreshValues(context, true);

				if (HasSecondLayout)
				{
					m_singleViewButton.Enabled = false;
					m_dualViewButton.Enabled = false;

					applyValues(context);
				}
				else
				{
					m_singleViewButton.Enabled = true;
					m_dualViewButton.Enabled = true;

				}

				m_singleViewButton.Reset(context, true);
				m_singleViewButton.RefreshValues(context, true);

				m_dualViewButton.Reset(context, true);
				m_dualViewButton.RefreshValues(context,true);
			}
		}

		protected override void applyValues(ICommContext context)
		{
			if (IsPrimaryLayout)
			{
				
				bool multipleMon = HasMultipleMonitors(context);
				// The !Visible check makes this sequence run once per opening; later calls find
				// the form already visible and skip it.
				if (HasSecondLayout && !m_secondLayout.Visible && multipleMon)
				{
					m_secondLayout.UnSkipAll();
					
					m_secondLayout.Visible = true;
					// The form stays at opacity zero while it is updated, rebuilt, initialised and
					// reset, then is set to 1 before refresh and layout, so it appears only once
					// built.
					m_secondLayout.Opacity =0.0f;

					updateStateApplier(true, context);
					m_secondLayout.UpdateSpec(context,true);
					m_secondLayout.Rebuild(context, true);
					m_secondLayout.InitializeControl(context,true);

					updateStateApplier(true, context);

					m_secondLayout.Reset(context,true);
					m_secondLayout.Opacity = 1f;
					m_secondLayout.RefreshValues(context, true);
					m_secondLayout.PerformLayout(context, true);
					m_secondLayout.Activate(context,false);
				}
				
			}
			base.applyValues(context);
		}

		protected virtual bool HasMultipleMonitors(ICommContext context)
		{
			// More than one screen counts as multiple monitors; 2 screens give true, 1 gives
			// false.
			return context.CurrentApplication.Session.ScreenManager.GetScreens(context).Count > 1;
		}

		//virtual function so can be overgiven by user
		protected virtual CSCanvasGraphicsMainViewSpec getViewport(StandardView orientation,string name)
		{
			return new CSCanvasGraphicsMainViewSpec()
			{
				InitialView = orientation,
				Name = name
			};
		}

		//Handle commands for changing data
		public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
		{
			base.HandleCommandEvent(sender, args);
		}


	private class SecondWindow : FormViewSpec
		{
			/// <summary>
			/// When the second form closes, its parent is told there is no second layout and is
			/// refreshed, so refreshValues re-enables the single and dual view buttons.
			/// </summary>
			public override void FireWindowClosed(bool fireEvent)
			{
				ICommBase s = Parent;

				if (s is EngCanvasWinManViewSpec)
				{
					EngCanvasWinManViewSpec p = (EngCanvasWinManViewSpec)s;
					p.HasSecondLayout = false;
					Visible = false;
					p.Reset(p.CurrentContext, true);
					p.RefreshValues(p.CurrentContext, true);

				}


			}


		}



	}

}
