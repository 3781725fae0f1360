/*
 * Builds and drives a tabbed debugging panel that inspects an editor view spec and the setup aid
 * behind it. buildSpec assembles the tabs once. They include a tree and a property sheet that
 * share one data path, plus overview buttons and three tables whose data paths are reloaded from
 * the context's "Aid" object on each RefreshValues. The buttons and the tree carry this spec's
 * GUID as BuddyId, and HandleCommandEvent acts only for such senders, dispatching on the sender's
 * Name and the command name. Overview buttons run rebuild, refresh or apply cycles on the sibling
 * editor found through the setup aid. The detail buttons open dialogs that are created on first
 * use and show analysis text.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Atoms;


namespace Welvoro.Comm.Gui.ViewSpecs
{
	/// <summary>
	/// A specialized EditorViewSpec whose content area analyzes a containing
	/// Editor. Displays things like
	/// the editor's ComponentViewSpec tree, temp values, container children
	/// etc.
	/// Okay, that was a lot of words. What this is, is a debugging tool.
	/// This view analyzes the containing Editor and any data that exists in its
	/// IGuiSetupAid.
	/// </summary>
	public class EditorAnalyzerViewSpec : EditorGroupViewSpec, IGuiAnalyzer
	{
        #region member fields

		/// <summary>
		/// Hold an instance of the DebugPropertySheetViewSpec, a sort of "display table".
		/// </summary>
		private DebugPropertySheetViewSpec m_propSheet;

        /// <summary>
        /// Hold an instance of the DebugTreeViewSpec, a.k.a the treeview.
        /// </summary>
        private DebugTreeViewSpec m_treeView;


		/// <summary>
		/// Hold an instance of the DebugControlsPanelViewSpec, the one that hold
		/// all the debug Control panels.
		/// </summary>
		private DebugControlsPanelViewSpec m_debugControlsVS;


		/// <summary>
		/// The table that holds all the values we're displaying.
		/// </summary>
		private TableViewSpec m_valuesTable;

		/// <summary>
		/// The table that holds all the monitored GUI components we're displaying.
		/// </summary>
		private TableViewSpec m_guiCompTable;

		/// <summary>
		/// The table that holds all the monitored GUI containers we're displaying.
		/// </summary>
		private TableViewSpec m_guiContTable;

		/// <summary>
		/// The Container Detail Dialog Box.
		/// Displays a StringViewSpec m_strContView.
		/// </summary>
		private StandardFormViewSpec m_contDialog;

		/// <summary>
		/// The Component Detail Dialog Box.
		/// Displays a StringViewSpec m_strCompView.
		/// </summary>
		private StandardFormViewSpec m_compDialog;

		/// <summary>
		/// Created empty in the constructor, so it is not null once the object exists.
		/// </summary>
		private List<CBPair<String, String>> m_scriptsInfo;

		/// <summary>
		/// When set, RefreshValues derives the shared DataPath of the tree, property sheet and
		/// controls panel from this node's GuidPath instead of from this spec's own DataPath.
		/// </summary>
		private ICommBase m_currentNode;

		/// <summary>
		/// Rich-text view inside the container dialog; it reads m_contDetail through a DataPath
		/// equal to that comm's Name.
		/// </summary>
		private StringViewSpec m_strContView;

		/// <summary>
		/// Rich-text view inside the component dialog, bound to m_compDetail by name in the same
		/// way.
		/// </summary>
		private StringViewSpec m_strCompView;

		/// <summary>
		/// Holds the text shown in the component dialog; every call to
		/// PopulateComponentsAnalysisBox overwrites its Value.
		/// </summary>
		private StringComm m_compDetail;

		/// <summary>
		/// Holds the text shown in the container dialog; every call to PopulateContainerAnalysisBox
		/// overwrites its Value.
		/// </summary>
		private StringComm m_contDetail;


        #endregion member fields

        
        #region constructors

        /// <summary>
        /// Initializes a new instance of the EditorAnalyzerViewSpec class.
        /// </summary>
		public EditorAnalyzerViewSpec()
            : base()
		{
			// Named "Analyzer" and labeled "Debug"; scrolling is turned off here, as it is on the
			// Overview, Comm View and Logs tabs.
			this.Name = "Analyzer";

            Label = "Debug";

            m_scriptsInfo = new List<CBPair<String, String>>();
            // A null current node makes RefreshValues push this spec's own DataPath down to the
            // tree, property sheet and controls panel.
            m_currentNode = null;
            
            ScrollType = ScrollTypes.None;
		}

        #endregion constructors


        #region methods

        /// <summary>
		/// Handles events that may result from our contents.
        /// 
        /// This is, far and away, the most complex part of the Analyzer, and
        /// it's likely not needed much past initial development.
        /// 
        /// We've got a lot of buttons and other observers for aspects of the
        /// app, so this method really ties a lot of individual aspects together
        /// to ensure communication.
        /// 
        /// It's all like a Rube Goldberg machine.
		/// </summary>
		/// <param name="sender">Who is the source event?</param>
		/// <param name="args">what was the event?</param>
		public override void HandleCommandEvent( ICommBase sender, CommandEventArgs args )
		{
			// Make sure we're the buddy of the sender spec.
			if( ( sender is IViewSpec ) && ( ( ( IViewSpec ) sender ).BuddyId == this.GUID ) )
			{
                // GetData is called with the event's context, and only a first element that is an
                // IGuiSetupAid counts; an empty list or any other first element leaves setupAid
                // null.
                var contextChildrenList = this.GetData( args.Context );
				IGuiSetupAid setupAid = ( contextChildrenList.Count > 0 && contextChildrenList[ 0 ] is IGuiSetupAid )
					? contextChildrenList[ 0 ] as IGuiSetupAid
                    : null;
				// The sibling is the editor the aid returns for this context. It stays null when
				// there is no aid or the view is not an IEditorViewSpec, and then only the two
				// Refresh buttons and tree selection still do anything.
				IEditorViewSpec sibling = ( setupAid != null ) ? setupAid.GetViewSpec( args.Context ) as IEditorViewSpec : null;

                // Dispatch is by the sender's exact Name string, so every branch below depends on
                // the Names given to the buttons in buildSpec and buildOverview; renaming a button
                // there disconnects it with no error.
                if( args.CommandName == "Pressed" )
                {
					if( sender.Name == "Refresh" )
                    {
						// Refresh reloads only the tree and property sheet, without recursion, and
						// leaves the tables and the sibling editor alone.
						m_treeView.RefreshValues( args.Context, false );
						m_propSheet.RefreshValues( args.Context, false );
						return;
					}
					if( sender.Name == "Refresh Temp List" )
					{
						// Calling this.RefreshValues first repoints the three tables' DataPath
						// from the aid, so the table refreshes that follow read the new paths; the
						// whole analyzer is then laid out recursively.
						this.RefreshValues( args.Context, false );
						m_treeView.RefreshValues( args.Context, false );
						m_propSheet.RefreshValues( args.Context, false );
						this.m_valuesTable.RefreshValues( args.Context, false );
						this.m_guiCompTable.RefreshValues( args.Context, false );
						this.m_guiContTable.RefreshValues( args.Context, false );
						this.PerformLayout( args.Context, true );
						return;
					}
					if( sibling != null )
					{
						// RunBuildSpec (label "Rebuild All") re-runs the update cycle on the
						// existing controls. RunRebuild (label "Rebuild Controls") closes and
						// clears the sibling's children and builds them again from scratch.
						if( ( sender.Name == "RunRebuild" ) || ( sender.Name == "RunBuildSpec" ) )
						{
							IViewSpec objToActivate = sibling;

							bool needToClearGui = ( sender.Name == "RunRebuild" );
							if( needToClearGui )
							{
								// The analyzer removes itself from its parent first; if that
								// parent lies under the sibling, this keeps the analyzer out of
								// the CloseOut loop and the Clear below.
								this.RemoveFromParent();
								
								// Each child view spec is closed out with the event's context
								// before Clear drops them from the sibling.
								foreach( IViewSpec spec in sibling.GetCommChildren<IViewSpec>( false ) )
								{
									spec.CloseOut( args.Context );
								}
								
								sibling.Clear<IViewSpec>();
							}
							// When the editor sits inside a dockable document, the document rather
							// than the editor receives the lifecycle calls, the layout and the
							// activation below.
							if( sibling.Parent is IDockableDocumentViewSpec )
							{
								objToActivate = ( IDockableDocumentViewSpec ) sibling.Parent;
							}
							
							if( needToClearGui )
							{
								// Data handlers are reinitialized only on the full rebuild, before
								// updates are suspended and before BuildSpec recreates the child
								// specs removed above.
								sibling.InitializeDataHandlers( args.Context );
								
								sibling.SuspendGuiUpdates( args.Context );
								
								// Full rebuild order is BuildSpec, InitializeSpec, UpdateSpec,
								// Rebuild, then InitializeControl, all recursive; the lighter path
								// below starts at UpdateSpec because the existing specs are kept.
								objToActivate.BuildSpec( args.Context, true );
								objToActivate.InitializeSpec( args.Context, true );
								objToActivate.UpdateSpec( args.Context, true );
								objToActivate.Rebuild( args.Context, true );
								objToActivate.InitializeControl( args.Context, true );
							}
							else
							{
								// Updates are suspended on the sibling even when objToActivate is
								// its parent document, and the matching ResumeGuiUpdates is also
								// called on the sibling, so both calls stay paired on the same
								// object.
								sibling.SuspendGuiUpdates( args.Context );
								
								objToActivate.UpdateSpec( args.Context, true );
								objToActivate.Rebuild( args.Context, true );
								objToActivate.InitializeControl( args.Context, true );
							}
							
							// Both paths finish with a recursive Reset and RefreshValues while GUI
							// updates are still suspended, and updates resume only afterwards.
							objToActivate.Reset( args.Context, true );
							objToActivate.RefreshValues( args.Context, true );
							
							sibling.ResumeGuiUpdates( args.Context );
							
							// A dockable document is laid out and then activated; a plain editor
							// is activated first and laid out afterwards.
							if( objToActivate is IDockableDocumentViewSpec )
							{
								objToActivate.PerformLayout( args.Context, true );
								objToActivate.Activate( args.Context, true );
							}
							else
							{
								sibling.Activate( args.Context, true );
								sibling.PerformLayout( args.Context, true );
							}
							return;
						}
						else if( sender.Name == "RunRefreshValuesLight" )
                        {
							// These four branches each forward one recursive call to the sibling
							// and return. The Light variants use RefreshValuesFromCopy and
							// ApplyValuesToCopy instead of RefreshValues and ApplyValues.
							sibling.RefreshValuesFromCopy( args.Context, true );
							return;
						}
						else if( sender.Name == "RunApplyValuesLight" )
                        {
							sibling.ApplyValuesToCopy( args.Context, true );
							return;
						}
						else if( sender.Name == "RunRefreshValues" )
                        {
							sibling.RefreshValues( args.Context, true );
							return;
						}
						else if( sender.Name == "RunApplyValues" )
                        {
							sibling.ApplyValues( args.Context, true );
							return;
						}
                        else if( sender.Name == "Component Detail Button")
						{
                            // The component table's SelectedId is resolved through the sibling's
                            // GUI aid cache; if nothing is found, the branch falls through and no
                            // dialog opens.
                            String id = this.m_guiCompTable.SelectedId;
                            IViewSpec spec = sibling.GetGuiAid().GetCachedViewSpec( id, args.Context );
                            if( spec != null )
                            {
                                this.PopulateComponentsAnalysisBox( spec.GetAnalysisDetail( args.Context ), args.Context );
                                return;
                            }
						}
                        else if( sender.Name == "Container Detail Button")
						{
                            // Containers are looked up differently, by GUID through GuidComm with
                            // the container table's SelectedId; a null result again leaves the
                            // event without effect.
                            IViewSpec spec = GuidComm.GetGuid< IViewSpec >( this.m_guiContTable.SelectedId, args.Context );
							if( spec != null )
                            {
								this.PopulateContainerAnalysisBox( spec.GetAnalysisDetail( args.Context ), args.Context );
                                return;
							}
						}
					}
				}
				
				else if( args.CommandName == "Selected" )
                {
                // Selected means something on the treeview
					if( sender == this.m_treeView )
                    {
						// Selecting a tree node moves the shared DataPath to this spec, the
						// property sheet and the controls panel, which are then refreshed;
						// selecting the node that is already current changes nothing.
						String newPath = this.m_treeView.DataPath;
						if( this.DataPath != newPath )
                        {
							// C# assignment chains evaluate right to left and pass along the
							// assigned value, so all three receive m_treeView.DataPath.
							this.m_debugControlsVS.DataPath = this.m_propSheet.DataPath = this.DataPath = this.m_treeView.DataPath;
							this.m_propSheet.RefreshValues( args.Context, true );
							this.m_debugControlsVS.RefreshValues( args.Context, true );
						}
					}
				}
			}
		}
		
			
		/// <summary>
		/// Refresh values in all the layers, including our contents.
		/// </summary>
        /// <param name="context">
        /// IComm context object used to retrieve objects in scope.
        /// </param>
		/// <param name="recurse">
        /// Indicates whether to refresh the children of this
		/// object or not. Defaults to true.
        /// </param>
		public override void RefreshValues( ICommContext context, bool recurse )
		{
            // Before buildSpec has created the tree and property sheet this block is skipped, and
            // the table assignments below carry their own null guards.
            if( this.m_treeView != null && this.m_propSheet != null )
			{
				// With no current node, this spec's DataPath is copied to the controls panel, the
				// tree and the property sheet, keeping all four on one path.
				if( this.m_currentNode == null )
                {
					this.m_debugControlsVS.DataPath = this.m_treeView.DataPath = this.m_propSheet.DataPath = this.DataPath;
				}
				else
				{
					// Otherwise the path comes from GuidPath.GetPathFromLastGuid on the current
					// node, is assigned to all three children, and only the controls panel is
					// refreshed in this step.
					String newPath =
						this.m_debugControlsVS.DataPath =
						this.m_treeView.DataPath =
						this.m_propSheet.DataPath =
						new GuidPath( this.m_currentNode ).GetPathFromLastGuid();
					this.m_debugControlsVS.RefreshValues( context, true );
				}
			}

			// Update data in our Comms to reflect actual Comm structure and the analysis of it.
			IGuiSetupAid aid = ( IGuiSetupAid ) context.GetObject( "Aid" );
			if( aid != null )
			{
				if( this.m_valuesTable != null )
				{
					// Each table's DataPath is replaced with what the aid computes now: temp data
					// paths for the values table, and GUI component and container info for the
					// other two.
					this.m_valuesTable.DataPath = aid.GetAllTempDataPaths( context );
				}
				if( this.m_guiCompTable != null )
				{
					this.m_guiCompTable.DataPath = aid.GetAllGUIInfo( context );
				}
				if( this.m_guiContTable != null )
				{
					this.m_guiContTable.DataPath = aid.GetAllGUIContainerInfo( context );
				}
			}
			
			// The base refresh runs last, after every DataPath above has been assigned, and
			// receives the caller's recurse flag unchanged.
			base.RefreshValues( context, recurse ); 
		}
		
			
		
		/// <summary>
		/// Build tabs for various views of the debugger.
		/// </summary>
		/// <param name="context">
        /// The current ICommContext that provides useful context into the
        /// application.
		/// </param>
		protected override void buildSpec( ICommContext context )
		{
		
		#region logical view part
		
			// First, we build the logical view, containing 2 column:
			// the view spec tree and property sheet.
			
			TabsViewSpec tabs = new TabsViewSpec();
			// The outer tab strip shows its tabs at the bottom, right to left, in VS2010 style
			// with the preference style off. Tabs are added in the order Overview, Comm View,
			// Logs, Events, Scripts, Search, Context, Controls.
			tabs.Name = "DebugTab";
			tabs.ShowTabsAtBottom = true;
			tabs.Height = -1;
			tabs.TabsStyle = TabDisplayStyles.VS2010;
			tabs.IsRightToLeft = true;
            tabs.UsePreferenceStyle = false;
			tabs.UseSimple = false;
			
			this.Add( tabs );
			
			TabViewSpec tabOverview = new TabViewSpec();
			tabOverview.Name = "Overview";
			tabOverview.Label = "Overview";
			tabOverview.Height = -1;
			tabOverview.ScrollType = ScrollTypes.None;
			
			tabs.Add( tabOverview );
			
			// buildOverview fills this layout with the editor buttons and the nested tables once
			// the layout is attached to the Overview tab.
			VerticalLayoutViewSpec layoutOverview = new VerticalLayoutViewSpec();
			layoutOverview.Name = "VerticalOverviewLayout";
			layoutOverview.Height = -1;
			
			tabOverview.Add( layoutOverview );


			// Build the overview tab
			buildOverview( layoutOverview );


			TabViewSpec tabLogical = new TabViewSpec();
			tabLogical.Name = "Comm Details";
			tabLogical.Label = "Comm View";
			tabLogical.Height = -1;
			tabLogical.ScrollType = ScrollTypes.None;
			
			tabs.Add( tabLogical );
			
			// This layout gets two row specs, 100 percent and an absolute 32; the 32 is two units
			// more than the Refresh button's Height of 30.
			VerticalLayoutViewSpec verticalMainLayout1 = new VerticalLayoutViewSpec();
			verticalMainLayout1.Name = "VerticalMainLayout1";
			verticalMainLayout1.Height = -1;
			verticalMainLayout1.IgnoreLabels = true;
			
			tabLogical.Add( verticalMainLayout1 );
			
			RowViewSpec rowInfo1 = new RowViewSpec();
			rowInfo1.Name = "Row Info 1";
			rowInfo1.RowType = RowSizeType.Percent;
			rowInfo1.RowSize = 100;
			
			verticalMainLayout1.Add( rowInfo1 );
			
			RowViewSpec rowInfo2 = new RowViewSpec();
			rowInfo2.Name = "Row Info 2";
			rowInfo2.RowType = RowSizeType.Absolute;
			rowInfo2.RowSize = 32;
			
			verticalMainLayout1.Add( rowInfo2 );

			// Horizontal splitter whose Distance of 0.25 is flagged as a percent value; the tree
			// is added first and the property sheet second.
			SplitterViewSpec splitLogical = new SplitterViewSpec();
			splitLogical.Name = "Splitter";
			splitLogical.IsHorizontal = true;
			splitLogical.Height = -1;
			splitLogical.Distance = 0.25f;
			splitLogical.IsDistancePercent = true;
			verticalMainLayout1.Add( splitLogical );
			
			// We add the CommTreeViewSpec to the splitter
			this.m_treeView = new DebugTreeViewSpec();
			this.m_treeView.Name = "Tree";
			this.m_treeView.BuddyId = this.GUID;
			
			splitLogical.Add( this.m_treeView );
			
			// And we add the property sheet to the splitter
			this.m_propSheet = new DebugPropertySheetViewSpec();
			this.m_propSheet.Name = "PropertySheet";
			this.m_propSheet.BuddyId = this.GUID;
			this.m_propSheet.Height = -1;

			splitLogical.Add( this.m_propSheet );
			
			// Named "Refresh" to match the first Pressed branch, which reloads only the tree and
			// property sheet.
			ButtonViewSpec refresh = new ButtonViewSpec();
			refresh.Name = "Refresh";
			refresh.Label = "Refresh";
			refresh.Height = 30;
			refresh.Width = 100;
			refresh.BuddyId = this.GUID;
			
			verticalMainLayout1.Add( refresh );


            TabViewSpec tabLogs = new TabViewSpec();
			tabLogs.Name = "Logs";
			tabLogs.Label = "Logs";
			tabLogs.Height = -1;
			tabLogs.ScrollType = ScrollTypes.None;
			
			tabs.Add( tabLogs );
			
			// The log, event, script, search and context panels get only a Name; unlike the
			// buttons, no BuddyId is set on them here.
			DebugLogPanelViewSpec logsPanel = new DebugLogPanelViewSpec();
			logsPanel.Name = "LogsPanel";
			
			tabLogs.Add( logsPanel );


			TabViewSpec tabEvents = new TabViewSpec();
			tabEvents.Name = "Events";
			tabEvents.Label = "Events";
			
			tabs.Add( tabEvents );
			
			DebugEventsPanelViewSpec eventsPanel = new DebugEventsPanelViewSpec();
			eventsPanel.Name = "EventsPanel";
			
			tabEvents.Add( eventsPanel );


			TabViewSpec tabScripts = new TabViewSpec();
			tabScripts.Name = "Scripts";
			tabScripts.Label = "Scripts";
			
			tabs.Add( tabScripts );
			
			DebugScriptsPanelViewSpec scriptsPanel = new DebugScriptsPanelViewSpec();
			scriptsPanel.Name = "Scripts Panel";
			
			tabScripts.Add( scriptsPanel );


            TabViewSpec tabSearch = new TabViewSpec();
			tabSearch.Name = "Search";
			tabSearch.Label = "Search";
			
			tabs.Add( tabSearch );
			
			DebugSearchPanelViewSpec searchPanel = new DebugSearchPanelViewSpec();
			searchPanel.Name = "SearchPanel";
			
			tabSearch.Add( searchPanel );


			TabViewSpec tabContext = new TabViewSpec();
			tabContext.Name = "Context";
			tabContext.Label = "Context";
			
			tabs.Add( tabContext );
			
			DebugContextPanelViewSpec contextPanel = new DebugContextPanelViewSpec();
			contextPanel.Name = "ContextPanel";
			
			tabContext.Add( contextPanel );


			TabViewSpec tabControls = new TabViewSpec();
			tabControls.Name = "Controls";
			tabControls.Label = "Controls";
			
			tabs.Add( tabControls );
			
			// Kept in a field because RefreshValues and tree selection set its DataPath and
			// refresh it together with the property sheet.
			m_debugControlsVS = new DebugControlsPanelViewSpec();
			m_debugControlsVS.Name = "ControlsPanel";
			
			tabControls.Add( m_debugControlsVS );
			
		#endregion logical view part
		
			
		
		
        // Build the inherited instance
			base.buildSpec( context );
		}


        /// <summary>
		/// Call this to populate the analysis box with text, usually the analysis data.
        /// NOTE: text can be html or rich text. <![CDATA[ \n's are ignored. ]]>
		/// </summary>
		/// <param name="text">The text we display.</param>
		/// <param name="context"></param>
		public void PopulateContainerAnalysisBox( String text, ICommContext context )
		{
            // The dialog and its text view are built on the first call only. Later calls skip to
            // the bottom and just replace the text, which relies on m_contDetail having been
            // created together with the dialog.
            if( this.m_contDialog == null )
            {
			    this.m_contDialog = new StandardFormViewSpec();
                this.m_contDialog.Name = "GUI Container Detail";
                this.m_contDialog.FormSizeType = StandardFormSizeType.Large;
                this.m_contDialog.FormButtonType = StandardFormButtonType.OKOnly;
                // The dialog is hosted under the application's "Dialogs" spec system: its first
                // child, then that child's "CommonDialogs" entry, each step casting and indexing
                // the previous result.
                IGuiSpecSystem dialogs = ( IGuiSpecSystem ) context.CurrentApplication[ "Dialogs" ];
                IViewSpec dialogsRoot = ( IViewSpec ) dialogs[ 0 ];
                IViewSpec commonDialogs = ( IViewSpec ) dialogsRoot[ "CommonDialogs" ];
                commonDialogs.Add( this.m_contDialog );
				
			// Add the string that holds the result of doing an analysis.
                this.m_strContView = new StringViewSpec();
                this.m_strContView.Name = "Container Component View";
                this.m_strContView.DisplayAsRich = true;
                this.m_contDialog.Add( this.m_strContView );
                this.m_contDetail = new StringComm();
                this.m_contDetail.Name = "Container Detail";
				this.m_strContView.Add( this.m_contDetail );
                this.m_strContView.DataPath = this.m_contDetail.Name;

                // On creation the dialog runs InitializeSpec, BuildSpec, UpdateSpec, Rebuild,
                // InitializeControl and Reset, each recursive.
                this.m_contDialog.InitializeSpec( context, true );
                this.m_contDialog.BuildSpec( context, true );
                this.m_contDialog.UpdateSpec( context, true );
                this.m_contDialog.Rebuild( context, true );
                this.m_contDialog.InitializeControl( context, true );
                this.m_contDialog.Reset( context, true );
            }
            // Every call overwrites the text, then refreshes, lays out and activates the dialog so
            // the new analysis is visible.
            this.m_contDetail.Value = text;
            this.m_contDialog.RefreshValues( context, true );
            this.m_contDialog.PerformLayout( context, true );
            this.m_contDialog.Activate( context, true );
		}

        /// <summary>
		/// Call this to populate the analysis box with text, usually the analysis data.
        /// NOTE: text can be html or rich text. <![CDATA[ \n's are ignored. ]]>
		/// </summary>
		/// <param name="text">The text we display.</param>
		/// <param name="context"></param>
		public void PopulateComponentsAnalysisBox( String text, ICommContext context )
		{
            // Mirrors PopulateContainerAnalysisBox with its own dialog, view and StringComm
            // fields, so the component and container detail dialogs are separate and hold
            // different text.
            if( this.m_compDialog == null )
            {
			    this.m_compDialog = new StandardFormViewSpec();
                this.m_compDialog.Name = "GUI Component Detail";
                this.m_compDialog.FormButtonType = StandardFormButtonType.OKOnly;
                this.m_compDialog.FormSizeType = StandardFormSizeType.Large;
                IGuiSpecSystem dialogs = ( IGuiSpecSystem ) context.CurrentApplication[ "Dialogs" ];
                IViewSpec dialogsRoot = ( IViewSpec ) dialogs[ 0 ];
                IViewSpec commonDialogs = ( IViewSpec ) dialogsRoot[ "CommonDialogs" ];
                commonDialogs.Add( this.m_compDialog );

			// Add the string that holds the result of doing an analysis.
                this.m_strCompView = new StringViewSpec();
                this.m_strCompView.Name = "Gui Component View";
                this.m_strCompView.DisplayAsRich = true;
                this.m_compDialog.Add( this.m_strCompView );
                // Bound to the view by its Name, "Component Detail", the same way the container
                // text is.
                this.m_compDetail = new StringComm();
                this.m_compDetail.Name = "Component Detail";
				this.m_strCompView.Add( this.m_compDetail );
                this.m_strCompView.DataPath = this.m_compDetail.Name;

                this.m_compDialog.InitializeSpec( context, true );
                this.m_compDialog.BuildSpec( context, true );
                this.m_compDialog.UpdateSpec( context, true );
                this.m_compDialog.Rebuild( context, true );
                this.m_compDialog.InitializeControl( context, true );
                this.m_compDialog.Reset( context, true );
            }
            this.m_compDetail.Value = text;
            this.m_compDialog.RefreshValues( context, true );
            this.m_compDialog.PerformLayout( context, true );
            this.m_compDialog.Activate( context, true );
		}

        /// <summary>
        /// Fills the Overview tab with a heading, a flow of buttons that drive the sibling editor,
        /// and a nested tab set holding the temp-value, GUI container and GUI component tables.
        /// Each button gets BuddyId = this.GUID and a Name that HandleCommandEvent compares
        /// exactly.
        /// </summary>
        private void buildOverview( VerticalLayoutViewSpec parent )
        {
            LabelViewSpec label = new LabelViewSpec();
            label.Name = "OverviewPanel";
            label.Label = "Editor Overview";
            label.Height = 20;
            parent.Add( label );

            FlowLayoutViewSpec buttonsPanel = new FlowLayoutViewSpec();
            buttonsPanel.Name = "ButtonsLayout";
            buttonsPanel.Height = -1;
            parent.Add( buttonsPanel );

            // Re-run the spec update, rebuild the controls and refresh the values.
            ButtonViewSpec rebuildApplyRefreshValues = new ButtonViewSpec();
            // The Name RunBuildSpec selects the branch that keeps the existing controls, even
            // though the label reads "Rebuild All".
            rebuildApplyRefreshValues.Name = "RunBuildSpec";
            rebuildApplyRefreshValues.Label = "Rebuild All";
            rebuildApplyRefreshValues.BuddyId = this.GUID;
            rebuildApplyRefreshValues.Width = 75;
            buttonsPanel.Add( rebuildApplyRefreshValues );


			// Clear the editor's controls and build them again from scratch.
            ButtonViewSpec rebuildApplyValues = new ButtonViewSpec();
            // The Name RunRebuild selects the clearing branch, which also detaches the analyzer
            // from its parent before rebuilding the sibling.
            rebuildApplyValues.Name = "RunRebuild";
            rebuildApplyValues.Label = "Rebuild Controls";
            rebuildApplyValues.BuddyId = this.GUID;
            rebuildApplyValues.Width = 150;
            buttonsPanel.Add( rebuildApplyValues );


			// Run RefreshValues.
            ButtonViewSpec refreshValues = new ButtonViewSpec();
            refreshValues.Name = "RunRefreshValues";
            refreshValues.Label = "Refresh";
            refreshValues.BuddyId = this.GUID;
            buttonsPanel.Add( refreshValues );

			
			// Run ApplyValues.
            ButtonViewSpec applyValues = new ButtonViewSpec();
            applyValues.Name = "RunApplyValues";
            applyValues.Label = "Apply";
            applyValues.BuddyId = this.GUID;
            buttonsPanel.Add( applyValues );

			
            ButtonViewSpec doLayout = new ButtonViewSpec();
            doLayout.Name = "RunDoLayout";
            doLayout.Label = "Do Layout";
            doLayout.BuddyId = this.GUID;
            doLayout.Width = 150;
            buttonsPanel.Add( doLayout );
            
            
			// Run a 'Light' refresh from the copy.
            ButtonViewSpec refreshValuesLight = new ButtonViewSpec();
            // RunRefreshValuesLight and RunApplyValuesLight route to the sibling's copy-based
            // refresh and apply.
            refreshValuesLight.Name = "RunRefreshValuesLight";
            refreshValuesLight.Label = "Refresh Light";
            refreshValuesLight.BuddyId = this.GUID;
            refreshValuesLight.Width = 150;
            buttonsPanel.Add( refreshValuesLight );

			
			// Run a 'Light' apply to the copy.
            ButtonViewSpec applyValuesLight = new ButtonViewSpec();
            applyValuesLight.Name = "RunApplyValuesLight";
            applyValuesLight.Label = "Apply Light";
            applyValuesLight.Width = 150;
            applyValuesLight.BuddyId = this.GUID;
            buttonsPanel.Add( applyValuesLight );
			
			
			// More subtabs!
			TabsViewSpec contentTabs = new TabsViewSpec();
			contentTabs.Name = "Tables";
            contentTabs.UsePreferenceStyle = false;
			contentTabs.TabsStyle = TabDisplayStyles.Angled;
            contentTabs.UseSimple = false;
			
			parent.Add( contentTabs );
			


			// Holds the Temp Vars table.
			TabViewSpec tabTemp = new TabViewSpec();
			tabTemp.Name = "Temp";
			tabTemp.Label = "Temporary Vars";
			
            contentTabs.Add( tabTemp );
			
			// Create the specs to hold the table
			VerticalLayoutViewSpec verticalTempLayout = new VerticalLayoutViewSpec();
			verticalTempLayout.Name = "Temp Vert";
			
			tabTemp.Add( verticalTempLayout );


			LabelViewSpec tempTableLabel = new LabelViewSpec();
			tempTableLabel.Name = "TempTable";
			tempTableLabel.Label = "Temporary (Local) Variables";
			tempTableLabel.Height = 20;
			
			verticalTempLayout.Add( tempTableLabel );
			
				
			// Add a table of temp values and such that were gathered elsewhere
			m_valuesTable = new TableViewSpec();
			m_valuesTable.Name = "Values";
			m_valuesTable.Height = -1;
			
			verticalTempLayout.Add( m_valuesTable );
			
			// Every value column uses Percent sizing with ColumnSize 0 except Tag, which is 33.33.
			ColumnViewSpec nameColumn = new ColumnViewSpec();
			nameColumn.Name = "Name";
			nameColumn.Label = "Name";
            nameColumn.ColumnType = ColumnSizeType.Percent;
            nameColumn.ColumnSize = 0;
			
			m_valuesTable.Add( nameColumn );


			ColumnViewSpec valueColumn = new ColumnViewSpec();
			valueColumn.Name = "Value";
			valueColumn.Label = "Value";
			valueColumn.ColumnType = ColumnSizeType.Percent;
			valueColumn.ColumnSize = 0;
			
			m_valuesTable.Add( valueColumn );


			ColumnViewSpec typeColumn = new ColumnViewSpec();
			typeColumn.Name = "Type";
			typeColumn.Label = "Type";
			typeColumn.ColumnType = ColumnSizeType.Percent;
			typeColumn.ColumnSize = 0;
			
			m_valuesTable.Add( typeColumn );

			
			ColumnViewSpec fieldTypeColumn = new ColumnViewSpec();
			fieldTypeColumn.Name = "FieldType";
			fieldTypeColumn.Label = "Field Type";
			fieldTypeColumn.ColumnType = ColumnSizeType.Percent;
			fieldTypeColumn.ColumnSize = 0;
			
			m_valuesTable.Add( fieldTypeColumn );


			ColumnViewSpec displayValueColumn = new ColumnViewSpec();
			displayValueColumn.Name = "DisplayValue";
			displayValueColumn.Label = "Display Value";
			displayValueColumn.ColumnType = ColumnSizeType.Percent;
			displayValueColumn.ColumnSize = 0;
			
			m_valuesTable.Add( displayValueColumn );

			
			ColumnViewSpec quantityColumn = new ColumnViewSpec();
			quantityColumn.Name = "Quantity";
			quantityColumn.Label = "Quantity";
			quantityColumn.ColumnType = ColumnSizeType.Percent;
			quantityColumn.ColumnSize = 0;
			
			m_valuesTable.Add( quantityColumn );


			ColumnViewSpec preferredUnitsColumn = new ColumnViewSpec();
			preferredUnitsColumn.Name = "PreferredUnits";
			preferredUnitsColumn.Label = "Preferred Units";
			preferredUnitsColumn.ColumnType = ColumnSizeType.Percent;
			preferredUnitsColumn.ColumnSize = 0;
			
			m_valuesTable.Add( preferredUnitsColumn );

			
			ColumnViewSpec preferredValueColumn = new ColumnViewSpec();
			preferredValueColumn.Name = "PreferredValue";
			preferredValueColumn.Label = "Preferred Value";
			preferredValueColumn.ColumnType = ColumnSizeType.Percent;
			preferredValueColumn.ColumnSize = 0;
			
			m_valuesTable.Add( preferredValueColumn );


			ColumnViewSpec rangeMinColumn = new ColumnViewSpec();
			rangeMinColumn.Name = "RangeMin";
			rangeMinColumn.Label = "Minimum";
			rangeMinColumn.ColumnType = ColumnSizeType.Percent;
			rangeMinColumn.ColumnSize = 0;
			
			m_valuesTable.Add( rangeMinColumn );


			ColumnViewSpec rangeMaxColumn = new ColumnViewSpec();
			rangeMaxColumn.Name = "RangeMax";
			rangeMaxColumn.Label = "Maximum";
			rangeMaxColumn.ColumnType = ColumnSizeType.Percent;
			rangeMaxColumn.ColumnSize = 0;
			
			m_valuesTable.Add( rangeMaxColumn );


			ColumnViewSpec formatStringColumn = new ColumnViewSpec();
			formatStringColumn.Name = "FormatString";
			formatStringColumn.Label = "Format String";
			formatStringColumn.ColumnType = ColumnSizeType.Percent;
			formatStringColumn.ColumnSize = 0;
			
			m_valuesTable.Add( formatStringColumn );

			
			ColumnViewSpec tagColumn = new ColumnViewSpec();
			tagColumn.Name = "Tag";
			tagColumn.Label = "Tag";
			tagColumn.ColumnType = ColumnSizeType.Percent;
			tagColumn.ColumnSize = 33.33f;

			m_valuesTable.Add( tagColumn );
			
			
			ColumnViewSpec acceptValuesColumn = new ColumnViewSpec();
			acceptValuesColumn.Name = "AcceptableValuesAsString";
			acceptValuesColumn.Label = "Acceptable Values";
			acceptValuesColumn.ColumnType = ColumnSizeType.Percent;
			acceptValuesColumn.ColumnSize = 0;
			
			m_valuesTable.Add( acceptValuesColumn );
			
			
			ColumnViewSpec unacceptValuesColumn = new ColumnViewSpec();
			unacceptValuesColumn.Name = "UnacceptableValuesAsString";
			unacceptValuesColumn.Label = "Unacceptable Values";
			unacceptValuesColumn.ColumnType = ColumnSizeType.Percent;
			unacceptValuesColumn.ColumnSize = 0;
			
			m_valuesTable.Add( unacceptValuesColumn );
			
			// Three row specs are added after the label, table and button: absolute 20, the same
			// as the label's Height, then percent 100, then absolute 25.
			RowViewSpec topTempRow = new RowViewSpec();
			topTempRow.Name = "TopGui";
			topTempRow.RowType = RowSizeType.Absolute;
			topTempRow.RowSize = 20;
			
			verticalTempLayout.Add( topTempRow );
			
			
			RowViewSpec mainTempRow = new RowViewSpec();
			mainTempRow.Name = "Main";
			mainTempRow.RowType = RowSizeType.Percent;
			mainTempRow.RowSize = 100;
			
			verticalTempLayout.Add( mainTempRow );

			
			RowViewSpec lastTempRow = new RowViewSpec();
			lastTempRow.Name = "BottomGui";
			lastTempRow.RowType = RowSizeType.Absolute;
			lastTempRow.RowSize = 25;
			
			verticalTempLayout.Add( lastTempRow );

			
			// Named "Refresh Temp List" for the branch that refreshes this spec, the tree, the
			// property sheet and all three tables, then lays everything out.
			ButtonViewSpec refreshTemps = new ButtonViewSpec();
			refreshTemps.Name = "Refresh Temp List";
			refreshTemps.Label = "Refresh Data";
			refreshTemps.BuddyId = this.GUID;
			
			verticalTempLayout.Add( refreshTemps );


             TabViewSpec tabGUIContainers = new TabViewSpec();
			tabGUIContainers.Name = "GUIContainers";
			tabGUIContainers.Label = "GUI Containers";
			
			contentTabs.Add( tabGUIContainers );

			// Create the specs to hold the table
			VerticalLayoutViewSpec guiContVertLayout = new VerticalLayoutViewSpec();
			guiContVertLayout.Name = "GUI Container Vert";

			tabGUIContainers.Add( guiContVertLayout );

			LabelViewSpec guiLabel = new LabelViewSpec();
			guiLabel.Name = "guiContLabel";
			guiLabel.Label = "All Monitored GUI Containers";
			guiLabel.Height = 20;

			guiContVertLayout.Add( guiLabel );


			// Given a BuddyId so its events pass the buddy check; its SelectedId is what the
			// Container Detail button resolves.
			m_guiContTable = new TableViewSpec();
			m_guiContTable.Name = "GUIContTable";
			m_guiContTable.BuddyId = this.GUID;
			m_guiContTable.Height = -1;

			guiContVertLayout.Add( m_guiContTable );
			

			// Looks up the selected container by GUID through GuidComm and shows its analysis text
			// in the container dialog.
			ButtonViewSpec getAnalysisButton = new ButtonViewSpec();
			getAnalysisButton.Name = "Container Detail Button";
			getAnalysisButton.Label = "Show Container Detail";
			getAnalysisButton.BuddyId = this.GUID;

			guiContVertLayout.Add( getAnalysisButton );


			// Each of the seven container columns is Percent with ColumnSize 33.33.
			ColumnViewSpec nameContColumn = new ColumnViewSpec();
			nameContColumn.Name = "Name";
			nameContColumn.Label = "Name";
            nameContColumn.ColumnType = ColumnSizeType.Percent;
			nameContColumn.ColumnSize = 33.33f;
			m_guiContTable.Add( nameContColumn );


			ColumnViewSpec widgetContColumn = new ColumnViewSpec();
			widgetContColumn.Name = "Type";
			widgetContColumn.Label = "Type";
            widgetContColumn.ColumnType = ColumnSizeType.Percent;
			widgetContColumn.ColumnSize = 33.33f;
			m_guiContTable.Add( widgetContColumn );


			ColumnViewSpec pathContColumn = new ColumnViewSpec();
			pathContColumn.Name = "Path";
			pathContColumn.Label = "Path";
            pathContColumn.ColumnType = ColumnSizeType.Percent;
			pathContColumn.ColumnSize = 33.33f;
			m_guiContTable.Add( pathContColumn );

			
			ColumnViewSpec countContColumn = new ColumnViewSpec();
			countContColumn.Name = "Count";
			countContColumn.Label = "Children";
            countContColumn.ColumnType = ColumnSizeType.Percent;
			countContColumn.ColumnSize = 33.33f;
			m_guiContTable.Add( countContColumn );
			
			
			ColumnViewSpec totalchildrenContColumn = new ColumnViewSpec();
			totalchildrenContColumn.Name = "TotalChildren";
			totalchildrenContColumn.Label = "Total Children";
            totalchildrenContColumn.ColumnType = ColumnSizeType.Percent;
			totalchildrenContColumn.ColumnSize = 33.33f;
			m_guiContTable.Add( totalchildrenContColumn );

			
			ColumnViewSpec tagContColumn = new ColumnViewSpec();
			tagContColumn.Name = "Tag";
			tagContColumn.Label = "Tag";
            tagContColumn.ColumnType = ColumnSizeType.Percent;
			tagContColumn.ColumnSize = 33.33f;
			m_guiContTable.Add( tagContColumn );

			ColumnViewSpec idContColumn = new ColumnViewSpec();
			idContColumn.Name = "GUID";
			idContColumn.Label = "Id";
            idContColumn.ColumnType = ColumnSizeType.Percent;
			idContColumn.ColumnSize = 33.33f;
			m_guiContTable.Add( idContColumn );



			// Same row sizes as the temp tab: absolute 20, percent 100, absolute 25.
			RowViewSpec topContRow = new RowViewSpec();
			topContRow.Name = "TopGui";
			topContRow.RowType = RowSizeType.Absolute;
			topContRow.RowSize = 20;
			guiContVertLayout.Add( topContRow );
			
			RowViewSpec secondContRow = new RowViewSpec();
			secondContRow.Name = "MainGUI";
			secondContRow.RowType = RowSizeType.Percent;
			secondContRow.RowSize = 100;
			guiContVertLayout.Add( secondContRow );
			
			RowViewSpec lastContRow = new RowViewSpec();
			lastContRow.Name = "InfoGUI";
			lastContRow.RowType = RowSizeType.Absolute;
			lastContRow.RowSize = 25;
			guiContVertLayout.Add( lastContRow );


            TabViewSpec tabGUIComp = new TabViewSpec();
			tabGUIComp.Name = "GUIComp";
			tabGUIComp.Label = "GUI Components";
			
			contentTabs.Add( tabGUIComp );

			// Create the specs to hold the table
			VerticalLayoutViewSpec guiVertLayout = new VerticalLayoutViewSpec();
			guiVertLayout.Name = "GUI Vert2";

			tabGUIComp.Add( guiVertLayout );

			LabelViewSpec guiLabel2 = new LabelViewSpec();
			guiLabel2.Name = "GUI Comp Label";
			guiLabel2.Label = "All Monitored GUI Components";
			guiLabel2.Height = 20;

			guiVertLayout.Add( guiLabel2 );


			// This table's SelectedId is looked up through the sibling's GUI aid cache rather than
			// by GUID, and it needs a non-null sibling.
			m_guiCompTable = new TableViewSpec();
			m_guiCompTable.Name = "GUI";
			m_guiCompTable.Height = -1;
			m_guiCompTable.BuddyId = this.GUID;

			guiVertLayout.Add( m_guiCompTable );


			ButtonViewSpec getAnalysisButton2 = new ButtonViewSpec();
			getAnalysisButton2.Name = "Component Detail Button";
			getAnalysisButton2.Label = "Show Component Detail";
			getAnalysisButton2.BuddyId = this.GUID;

			guiVertLayout.Add( getAnalysisButton2 );


			// Component columns are Percent at 33.33 except ProxyRangeMinimum and
			// ProxyRangeMaximum, which are 0.
			ColumnViewSpec nameGUIColumn = new ColumnViewSpec();
			nameGUIColumn.Name = "Name";
			nameGUIColumn.Label = "Name";
            nameGUIColumn.ColumnType = ColumnSizeType.Percent;
			nameGUIColumn.ColumnSize = 33.33f;
			m_guiCompTable.Add( nameGUIColumn );

			ColumnViewSpec valueGUIColumn = new ColumnViewSpec();
			valueGUIColumn.Name = "ProxyStringValue";
			valueGUIColumn.Label = "Value";
            valueGUIColumn.ColumnType = ColumnSizeType.Percent;
			valueGUIColumn.ColumnSize = 33.33f;
			m_guiCompTable.Add( valueGUIColumn );

			ColumnViewSpec widgetGUIColumn = new ColumnViewSpec();
			widgetGUIColumn.Name = "Type";
			widgetGUIColumn.Label = "Type";
            widgetGUIColumn.ColumnType = ColumnSizeType.Percent;
			widgetGUIColumn.ColumnSize = 33.33f;
			m_guiCompTable.Add( widgetGUIColumn );

			ColumnViewSpec pathGUIColumn = new ColumnViewSpec();
			pathGUIColumn.Name = "Path";
			pathGUIColumn.Label = "Path";
            pathGUIColumn.ColumnType = ColumnSizeType.Percent;
			pathGUIColumn.ColumnSize = 33.33f;
			m_guiCompTable.Add( pathGUIColumn );

			ColumnViewSpec dpathGUIColumn = new ColumnViewSpec();
			dpathGUIColumn.Name = "DataPath";
			dpathGUIColumn.Label = "Data Path";
            dpathGUIColumn.ColumnType = ColumnSizeType.Percent;
			dpathGUIColumn.ColumnSize = 33.33f;
			m_guiCompTable.Add( dpathGUIColumn );

			ColumnViewSpec rangeMinGUIColumn = new ColumnViewSpec();
			rangeMinGUIColumn.Name = "ProxyRangeMinimum";
			rangeMinGUIColumn.Label = "Minimum";
            rangeMinGUIColumn.ColumnType = ColumnSizeType.Percent;
			rangeMinGUIColumn.ColumnSize = 0;
			m_guiCompTable.Add( rangeMinGUIColumn );

			ColumnViewSpec rangeMaxGUIColumn = new ColumnViewSpec();
			rangeMaxGUIColumn.Name = "ProxyRangeMaximum";
			rangeMaxGUIColumn.Label = "Maximum";
            rangeMaxGUIColumn.ColumnType = ColumnSizeType.Percent;
			rangeMaxGUIColumn.ColumnSize = 0;
			m_guiCompTable.Add( rangeMaxGUIColumn );
			
			ColumnViewSpec tagGUIColumn = new ColumnViewSpec();
			tagGUIColumn.Name = "Tag";
			tagGUIColumn.Label = "Tag";
            tagGUIColumn.ColumnType = ColumnSizeType.Percent;
			tagGUIColumn.ColumnSize = 33.33f;
			m_guiCompTable.Add( tagGUIColumn );

			ColumnViewSpec idGUIColumn = new ColumnViewSpec();
			idGUIColumn.Name = "GUID";
			idGUIColumn.Label = "Id";
            idGUIColumn.ColumnType = ColumnSizeType.Percent;
			idGUIColumn.ColumnSize = 33.33f;
			m_guiCompTable.Add( idGUIColumn );



			// Rows of absolute 20, percent 100 and absolute 25, matching the other two table tabs.
			RowViewSpec topGUIRow = new RowViewSpec();
			topGUIRow.Name = "TopGui2";
			topGUIRow.RowType = RowSizeType.Absolute;
			topGUIRow.RowSize = 20;
			guiVertLayout.Add( topGUIRow );
			
			RowViewSpec secondGUIRow = new RowViewSpec();
			secondGUIRow.Name = "MainGUI2";
			secondGUIRow.RowType = RowSizeType.Percent;
			secondGUIRow.RowSize = 100;
			guiVertLayout.Add( secondGUIRow );
			
			RowViewSpec lastGUIRow = new RowViewSpec();
			lastGUIRow.Name = "InfoGUI";
			lastGUIRow.RowType = RowSizeType.Absolute;
			lastGUIRow.RowSize = 25;
			guiVertLayout.Add( lastGUIRow );
		}

        #endregion methods
	}
}
