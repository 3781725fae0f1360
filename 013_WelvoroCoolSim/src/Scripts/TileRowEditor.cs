/*
 * Builds the editor panels for a tile row when a "BuildSpec" rule runs against an editor view
 * spec. CanRun accepts only that rule action with an EditorViewSpec target. DoWork then takes the
 * target's GUI setup aid and stops unless the edited object is a TileRow. Otherwise it registers
 * display labels and temporary data items, then adds Geometry, Specifications, a beta-only
 * Advanced group, a library panel and an analyzer to the target. Temporary items are registered
 * before any view spec is requested by the same path name.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Gui;
using System.Windows.Forms;
using System.Windows.Media;
using Welvoro.Comm.Graphics;


namespace Welvoro.CoolSim.Scripts
{
	[CompiledScript( "TileRowEditor" )]

	public class TileRowEditor : CompiledScriptEntry		// Do NOT mangle the name of this class
	{
		/// <summary>
		/// Returns true only when RuleAction equals "BuildSpec" and the target is an
		/// EditorViewSpec. cannotRun is set to true to reject, so the result is its
		/// negation.
		/// </summary>
		public override bool CanRun( ICommContext context )
		{
			// The flag starts false, and either check can set it; the method returns its negation,
			// so both checks must pass.
			bool cannotRun = false;

			dynamic ruleAction = context.GetDataItem( "RuleAction" );
			// The static object.Equals returns false for a missing (null) item, so an absent
			// RuleAction also rejects.
			if ( !Equals( ruleAction, "BuildSpec" ) ) {cannotRun = true;}

			dynamic targetUnk = context.GetObject( "Target" );
			// Because of the !cannotRun short-circuit, GetType is only called on the target when
			// the rule action already matched.
			if ( !cannotRun && !CommFactory.IsOfType( targetUnk.GetType(), "EditorViewSpec" ) ) { cannotRun = true; }

			return ( !cannotRun );
		}

		public override void DoWork( ICommContext context )
		{
			// Target is used dynamically; DoWork calls GetGuiAid and Add on it without a type
			// check of its own.
			dynamic target = context.GetObject( "Target" );

			IGuiSetupAid aid = target.GetGuiAid();
			// The front copy is used here only to decide whether this script applies to the edited
			// object.
			dynamic spec = aid.GetFrontCopy( context );
			if ( !CommFactory.IsOfType( spec.GetType(), "TileRow" ) )
			{
				// Returning here leaves the target without any labels, temporary items or groups
				// from this script.
				return;
			}

			// Admin mode decides whether the Swap Alignment button and the library panel are
			// visible.
			bool advancedMode = context.CurrentApplication.IsRunningInAdminMode( context );

			// UI/UX Preparations
			aid.AddLabel( "Start Point X", "Start (X)" );
			aid.AddLabel( "Start Point Z", "Start (Z)" );
			aid.AddLabel( "NumberOfTiles", "Number of Tiles in Row" );
			aid.AddLabel( "Tile Number", "Tile Number" );
			aid.AddLabel( "Individual Tile Specification", "Individual Tile Specification" );
			aid.AddLabel( "End Point X", "Tile Row Length" );
			aid.AddLabel( "End Point Z", "Tile Row Width" );

			// Local: Labels
			aid.AddLabel( "Local ReferenceId", "Library Reference" );
			aid.AddLabel( "Local Percent Open Area", "% Open Area" );
			aid.AddLabel( "Local Size X", "Tile Length" );
			aid.AddLabel( "Local Size Z", "Tile Width" );
			aid.AddLabel( "Local Make", "Make" );
			aid.AddLabel( "Local Model", "Model" );
			aid.AddLabel( "Enable Auto Alignment", "Enable Automatic Alignment" );
			aid.AddLabel( "Local Color", "Color" );

			// DataItem labels: not a member of class
			aid.AddLabel( "Tile Direction Short", "Tile Row" );
			aid.AddLabel( "ReferenceId", "Library Reference" );
			aid.AddLabel( "Local Adaptive Tile", "Power Assist Tile" );
			aid.AddLabel( "Local RackRow", "Rackrow" );
			aid.AddLabel( "Local Rack", "Rack Number" );
			aid.AddLabel( "Local Sensor Height", "Sensor Height" );

			// DataItem: not members of class
			aid.AddToTemp( new StringComm() { Name = "Last Tile Number", Value = "All" }, context );
			aid.AddToTemp( new StringComm() { Name = "Tile Direction Short", Value = "" }, context );
			aid.AddToTemp( new StringComm() { Name = "Tile Number", Value = "All" }, context );

			// Local: not members of class
			aid.AddToTemp( new StringComm() { Name = "Local Make" }, context );
			aid.AddToTemp( new StringComm() { Name = "Local Model" }, context );
			aid.AddToTemp( new StringComm() { Name = "Local ReferenceId" }, context );
			aid.AddToTemp( new DoubleComm() { Name = "Local Percent Open Area" }, context );
			aid.AddToTemp( new ColorComm() { Name = "Local Color" }, context );
			aid.AddToTemp( new BoolComm() { Name = "Local Adaptive Tile" }, context );
			// The defaults "Select", "1" and "Top" match the first choice of the RackRow, RackNo
			// and SensorHeight choice specs.
			aid.AddToTemp( new StringComm() { Name = "Local RackRow", Value = "Select" }, context );
			aid.AddToTemp( new StringComm() { Name = "Local Rack", Value = "1" }, context );
			aid.AddToTemp( new StringComm() { Name = "Local Sensor Height", Value = "Top" }, context );

			// Quantities
			string sPreferredLength = context.CurrentMainApplication.GetPreferredUnitsForQuantity( "Length", context );

			// Every item in this loop gets the "Length" quantity, so all six are shown in the same
			// preferred units.
			foreach ( string str in new string[] { "End Point X", "End Point Z", "Start Point X", "Start Point Z",
												   "Local Size X", "Local Size Z" } )
			{
				aid.AddToTemp( new DoubleComm() { Name = str, Quantity = "Length", PreferredUnits = sPreferredLength }, context );
			}

			// Get/allow various settings (their order of visibility)

			aid.AddToTemp( new IntegerComm( 5 )
			{
				Name = "NumberOfTiles",
				RangeMin = 1,
				RangeMax = 50
			}, context );

			// The three flags are created with false as their constructor value.
			foreach ( string name in new string[] { "Local Tile Specification", "RefreshAll", "DoRepair" } )
			{
				aid.AddToTemp( new BoolComm( false ) { Name = name }, context );
			}

			/* UI construction */

			// ( +) Geometry
			var specGeom = new EditorGroupViewSpec()
			{
				Name = "Geometry",
				Label = "Geometry",
				ScrollType = ScrollTypes.Vertical
			};
			// Each section follows the same order: the group is added to its parent first and then
			// passed to UpdateContainerViewSpec.
			target.Add( specGeom );

			aid.UpdateContainerViewSpec( specGeom, context );

			VerticalLayoutViewSpec geometryLayout = new VerticalLayoutViewSpec()
			{
				Name = "GeometryVertLayout",
				Dock = AlignmentTypes.DockFill,
				RightPadding = 30
			};
			specGeom.Add( geometryLayout );

			LineGroupViewSpec specNumOfTiles = new LineGroupViewSpec()
			{
				Name = "NumberOfTilesGroup",
				Label = "",
				ShowBorder = false,
				RightPadding = 45
			};
			geometryLayout.Add( specNumOfTiles );

			aid.UpdateContainerViewSpec( specNumOfTiles, context );

			// Passing the group with true places the field's view inside that group rather than at
			// the top level.
			aid.GetViewSpecForPath( "NumberOfTiles", specNumOfTiles, true, context ); // nest within group

			var swapDirectionsFlow = new FlowLayoutViewSpec()
			{
				Name = "Swap Directions"
			};
			geometryLayout.Add( swapDirectionsFlow );


			var specRotateTileRow = new ButtonViewSpec()
			{
				Name = "Rotate TileRow",
				Label = "Rotate",
				Width = 110
			};
			// UpdateViewSpecForPath binds a prepared spec to a path; the spec is then added to the
			// flow layout by hand.
			aid.UpdateViewSpecForPath( "Rotate TileRow", specRotateTileRow, context );
			swapDirectionsFlow.Add( specRotateTileRow );

			// Only the Swap Alignment button depends on admin mode; Rotate is always shown.
			var specSwapAlignment = new ButtonViewSpec()
			{
				Name = "Swap Alignment",
				Label = "Swap Alignment",
				Width = 110,
				Visible = advancedMode 
			};
			aid.UpdateViewSpecForPath( "Swap Alignment", specSwapAlignment, context );
			swapDirectionsFlow.Add( specSwapAlignment );


			LineGroupViewSpec group = new LineGroupViewSpec()
			{
				Name = "Group1",
				RightPadding = 45,
				Label = "",
				ShowBorder = false
			};
			geometryLayout.Add( group );

			// All five fields share one line group, and they appear in the order of these calls.
			aid.GetViewSpecForPath( "Enable Auto Alignment", group, true, context ); // nest within group
			aid.GetViewSpecForPath( "Start Point X", group, true, context ); // nest within group
			aid.GetViewSpecForPath( "Start Point Z", group, true, context );
			aid.GetViewSpecForPath( "Local Size X", group, true, context );
			aid.GetViewSpecForPath( "Local Size Z", group, true, context );

			LineGroupViewSpec specTileSize = new LineGroupViewSpec()
			{
				Name = "TileSize",
				Label = "",
				ShowBorder = false,
				RightPadding = 45
			};
			geometryLayout.Add( specTileSize );

			aid.UpdateContainerViewSpec( specTileSize, context );

			LineGroupViewSpec specEP = new LineGroupViewSpec()
			{
				Name = "EndPointGroup",
				Label = "Row Size",
				ShowBorder = false,
				RightPadding = 45,
			};
			geometryLayout.Add( specEP );

			aid.UpdateContainerViewSpec( specEP, context );


			// The returned view specs are kept so that both end-point fields can be shown
			// read-only.
			dynamic specEP_X = aid.GetViewSpecForPath( "End Point X", specEP, true, context ); // nest within group
			dynamic specEP_Z = aid.GetViewSpecForPath( "End Point Z", specEP, true, context );
			// With both disabled, row length and width are displayed but cannot be typed in.
			specEP_X.Enabled = false;
			specEP_Z.Enabled = false;

			LineGroupViewSpec colorGroup = new LineGroupViewSpec()
			{
				Name = "ColorGroup",
				Label = "",
				ShowBorder = false,
			};
			geometryLayout.Add( colorGroup );

			aid.GetViewSpecForPath( "Local Color", colorGroup, true, context ); // nest within group


			// (+) Specifications
			var specTileProperties = new EditorGroupViewSpec()
			{
				Name = "Tile Properties",
				Label = "Specifications",
				ScrollType = ScrollTypes.Vertical
			};
			target.Add( specTileProperties );

			aid.UpdateContainerViewSpec( specTileProperties, context );

			VerticalLayoutViewSpec tilePropertiesLayout = new VerticalLayoutViewSpec()
			{
				Dock = AlignmentTypes.DockFill,
				Name = "TilePropertiesLayout"
			};
			specTileProperties.Add( tilePropertiesLayout );

			LineGroupViewSpec tileGroup = new LineGroupViewSpec()
			{
				Name = "TileGroup",
				Label = "",
				RightPadding = 45,
				TopPadding = 0,
				ShowBorder = false
			};
			tilePropertiesLayout.Add( tileGroup );

			aid.GetViewSpecForPath( "Individual Tile Specification", tileGroup, true, context ); // nest within group


			// The choice list starts with the single entry "All", which matches the Tile Number
			// default in temp storage.
			var choice_TileNumber = new ChoiceViewSpec()
			{
				Name = "Tile Number",
				Choices = "All",
				ChoiceLabels = "All",
			};
			aid.UpdateViewSpecForPath( "Tile Number", choice_TileNumber, context );
			tileGroup.Add( choice_TileNumber );

			LineGroupViewSpec tileDetailsGroup = new LineGroupViewSpec()
			{
				Name = "Group1",
				Label = "",
				RightPadding = 45,
				TopPadding = 0,
				ShowBorder = false
			};
			tileGroup.Add( tileDetailsGroup );

			// Percent open area, make and model are nested under the tile group, beneath the tile
			// number choice.
			aid.GetViewSpecForPath( "Local Percent Open Area", tileDetailsGroup, true, context ); // nest within group

			var choice_ReferenceId = new LibraryReferenceViewSpec()
			{
				Name = "ReferenceId"
			};
			aid.UpdateViewSpecForPath( "ReferenceId", choice_ReferenceId, context );
			aid.GetViewSpecForPath( "Local Make", tileDetailsGroup, true, context );
			aid.GetViewSpecForPath( "Local Model", tileDetailsGroup, true, context );

			LineGroupViewSpec adaptiveTileGroup = new LineGroupViewSpec()
			{
				Name = "AdaptiveTileGroup",
				Label = "",
				RightPadding = 45,
				TopPadding = 0,
			};
			tilePropertiesLayout.Add( adaptiveTileGroup );

			// The power assist tile flag heads its own group, which also holds the three rack and
			// sensor choices added below.
			aid.GetViewSpecForPath( "Local Adaptive Tile", adaptiveTileGroup, true, context ); // nest within group

			var choice_RackRow = new ChoiceViewSpec()
			{
				Name = "RackRow",
				Choices = "Select",
				ChoiceLabels = "Select",
				TopPadding = 0
			};
			aid.UpdateViewSpecForPath( "Local RackRow", choice_RackRow, context );
			adaptiveTileGroup.Add( choice_RackRow );

			var choice_RackNo = new ChoiceViewSpec()
			{
				Name = "RackNo",
				Choices = "1",
				ChoiceLabels = "1",
				TopPadding = 0
			};
			aid.UpdateViewSpecForPath( "Local Rack", choice_RackNo, context );
			adaptiveTileGroup.Add( choice_RackNo );

			// Sensor height offers three fixed choices, and the choice values match their labels.
			var choice_SensorHeight = new ChoiceViewSpec()
			{
				Name = "SensorHeight",
				Choices = "Top,Middle,Bottom",
				ChoiceLabels = "Top,Middle,Bottom",
				TopPadding = 0
			};
			aid.UpdateViewSpecForPath( "Local Sensor Height", choice_SensorHeight, context );
			adaptiveTileGroup.Add( choice_SensorHeight );

			// Advanced
			bool beta = ( (IPreferencesComm)( (IContainerComm)context.CurrentApplication )["Preferences"] ).GetPreferenceAsBool( "Advanced/Beta", "Beta Mode", context );
			var specAdvanced = new EditorGroupViewSpec()
			{
				Name = "Advanced",
				Label = "Advanced",
				ScrollType = ScrollTypes.Vertical,
			};


			// Only attaching the Advanced group to the target depends on beta; its layout and snap
			// controls are built and updated either way.
			if ( beta ) { target.Add( specAdvanced ); }


			aid.UpdateContainerViewSpec( specAdvanced, context );

			VerticalLayoutViewSpec advancedVertLayout = new VerticalLayoutViewSpec()
			{
				Name = "AdvancedVertLayout",
				Dock = AlignmentTypes.DockFill,
			};
			specAdvanced.Add( advancedVertLayout );

			aid.UpdateContainerViewSpec( advancedVertLayout, context );

			// EditorSnap.Build fills the advanced layout and is given the same preferred length
			// units as the geometry fields.
			EditorSnap.Build( aid, advancedVertLayout, sPreferredLength, context );

			var specLib = new EditorLibraryViewSpec()
			{
				Visible = advancedMode 
			};

			// The library panel is always added; its visibility follows admin mode.
			target.Add( specLib );

			aid.UpdateContainerViewSpec( specLib, context );

			var editAnalyzer = new EditorAnalyzerViewSpec();
			// The analyzer is set up last, after every section has been added to the target.
			aid.InitializeAnalyzer( editAnalyzer, target, context );
		}
	}
}
