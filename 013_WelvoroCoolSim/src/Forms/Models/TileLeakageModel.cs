/*
 * Backs a dialog that sets a room's tile leakage, as either a percent of total flowrate or a
 * volumetric flowrate per area. Load reads the Room from the context and sends its values, with
 * the current unit, to the view as "UpdateAndShowDialog". HandleCommandEvent then routes the
 * view's commands. A unit change rescales the cached per-area value from the previous unit to the
 * new one and sends it back as "ReloadData". ApplyData writes the values to the room.
 */
using System;
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Extensions;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Comms;
using Welvoro.Graphics.Interfaces;
using System.Collections.Generic;

namespace Welvoro.CoolSim.Forms.Models
{
	public class TileLeakageModel : ModelBase
	{
		#region Nested classes

		/// <summary>
		/// Exposes the base class's fireEndLongOperationEvent through a public method so the
		/// constructor can end the long operation cursor.
		/// </summary>
		class UseWaitingCursor : StandardFormViewSpec
		{
			public void StopWaiting( ICommContext context )
			{
				this.fireEndLongOperationEvent( context );
			}
		}

		#endregion Nested classes

		#region Fields (0) 

		private Room m_room;

		private double m_percentOfTotalFlowrate;
		/// <summary>
		/// Per-area value in the unit m_funit, set by the UpdateVolumetricFlowratePerArea command
		/// and rescaled on each unit change.
		/// </summary>
		private double m_volumetricFlowratePerArea;

		/// <summary>
		/// m_funit is the unit now shown; m_lastFUnit is the unit before the latest change and is
		/// the source unit of the rescale. Both start in m3/s.
		/// </summary>
		private FlowRateUnit m_funit = FlowRateUnit.M3_S;
		private FlowRateUnit m_lastFUnit = FlowRateUnit.M3_S;

		private enum FlowRateUnit
		{
			CFM, M3_S
		}

		#endregion Fields 

		#region Constructors (1) 

		/// <summary>
		/// Initializes a new instance of the TileLeakageModel class.
		/// </summary>
		public TileLeakageModel(ICommContext context )
			: base( context )
		{
			// this is used to stop the long operation cursor
			UseWaitingCursor uwc = new UseWaitingCursor();
			uwc.StopWaiting( context );
		}

		#endregion Constructors 

		#region Implementation - IModel

		public override void HandleCommandEvent( IView sender, CommandEventArgs args )
		{
			try
			{
				string commandName = args.CommandName;
				switch( commandName )
				{
					case "ApplyData":
						this.applyData( (Dictionary<string,object> ) args.Data );
						break;
					case "UpdateUnit":
						this.updateUnit( args.Data );
						break;
					case "UpdateVolumetricFlowratePerArea":
						this.m_volumetricFlowratePerArea = Convert.ToDouble( args.Data[ "VolumetricFlowratePerArea" ] );
						break;
				}
			}
			catch( Exception ex )
			{
				((MessageLibrary) ((ContainerComm)this.CoolSimApplication)[ "Messages" ]).AddException( ex, this.Context );
			}
		}

		public override void Load()
		{
			object room = this.Context.GetDataItem( "Room" );

			// Once a room has been loaded, this check passes whatever the context now holds.
			if( this.m_room == null && !(room is Room) )
			{
				throw new Exception( "Invalid Input Data" );
			}

			this.m_room = room as Room;

			Dictionary<string,object> data = new Dictionary<string, object>
			                                 	{
			                                 		{ "PercentOfTotalFlowrate", this.m_room.PercentOfTotalFlowrate.Value },
			                                 		{ "VolumetricFlowratePerArea", this.m_room.VolumetricFlowratePerArea.Value },
			                                 		{ "Unit", this.getFlowRateUnitString( this.m_funit ) }
			                                 	};
			CommandEventArgs ceargs = this.CreateCommandEventArgs( "UpdateAndShowDialog", data );
			this.FireModelPropertyChanged( this, ceargs );
		}

		#endregion Implementation - IModel

		#region Instance Methods (5)

		/// <summary>
		/// Any other string, null included, falls back to m3/s.
		/// </summary>
		private FlowRateUnit getFlowRateUnitEnum( string unitString )
		{
			switch( unitString )
			{
				case "cfm":
					return FlowRateUnit.CFM;
				case "m3/s":
					return FlowRateUnit.M3_S;
			}

			return FlowRateUnit.M3_S;
		}

		private string getFlowRateUnitString( FlowRateUnit unit )
		{
			switch( unit )
			{
				case FlowRateUnit.CFM:
					return "cfm";
				case FlowRateUnit.M3_S:
					return "m3/s";
			}
			return "";
		}

		private void applyData( Dictionary<string,object> data )
		{
			// All four keys must be present, with decimal values and bool flags; otherwise the
			// room is left untouched and no error is reported.
			if( data.ContainsKey( "PercentOfTotalFlowrate" ) && data[ "PercentOfTotalFlowrate" ] is decimal
			 && data.ContainsKey( "VolumetricFlowratePerArea" ) && data[ "VolumetricFlowratePerArea" ] is decimal
			 && data.ContainsKey( "PercentOfTotalFlowrateFlag" ) && data[ "PercentOfTotalFlowrateFlag" ] is bool
			 && data.ContainsKey( "VolumetricFlowratePerAreaFlag" ) && data[ "VolumetricFlowratePerAreaFlag" ] is bool )
			{
				// Failures in conversion or in room writes are swallowed here, so
				// HandleCommandEvent never reports them.
				try
				{
					bool useIndoorBoundaryCondition = (bool) data[ "PercentOfTotalFlowrateFlag" ];
					bool sameAsIndoor = (bool) data[ "VolumetricFlowratePerAreaFlag" ];

					// If both flags are true, this branch runs and then the next one sets the
					// percent back to 0, so the per-area value wins. If neither flag is true, the
					// room is unchanged but the document is still marked changed.
					if( useIndoorBoundaryCondition )
					{
						this.m_room.UsePercentOfTotalFlowrate.Value = true;
						this.m_room.PercentOfTotalFlowrate.Value = Convert.ToDouble( data[ "PercentOfTotalFlowrate" ] );
						this.m_room.VolumetricFlowratePerArea.Value = 0;
					}

					if( sameAsIndoor )
					{
						this.m_room.UseVolumetricFlowratePerArea.Value = true;
						// The value shown in the unit chosen, kept in m3/s.
						this.m_room.VolumetricFlowratePerArea.Value = Welvoro.Comm.Singletons.UnitsManager.Instance.ConvertDouble( Convert.ToDouble( data[ "VolumetricFlowratePerArea" ] ),
							"VolumeFlowRate", this.getFlowRateUnitString( this.m_funit ), this.getFlowRateUnitString( FlowRateUnit.M3_S ) );
						this.m_room.PercentOfTotalFlowrate.Value = 0;
					}
					// Written to the room at once (Apply), whatever the Room editor is closed with.
					this.Context.CurrentRootDocument.DocumentHasChanged( this.Context );
				}
				catch
				{

				}
			}
		}

		private void updateUnit( Dictionary<string,object> data )
		{
			if( data.ContainsKey( "Unit" ) && data[ "Unit" ] is string )
			{
				string unitString = data[ "Unit" ] as string;
				// The old unit must be saved before it is overwritten, or the rescale would
				// convert from the new unit to itself.
				this.m_lastFUnit = this.m_funit;
				this.m_funit = this.getFlowRateUnitEnum( unitString );

				this.updateValuesWithRespectToUnit();
			}
		}

		private void updateValuesWithRespectToUnit()
		{
			// The value is rounded to 4 decimals before conversion. For example, 0.123456 in m3/s
			// becomes 0.1235 and is then converted to the new unit.
			this.m_volumetricFlowratePerArea = this.GetDisplayStringForUnits( Math.Round( Convert.ToDouble( this.m_volumetricFlowratePerArea ), 4 ),
			                                                                           "VolumeFlowRate",
			                                                                           this.getFlowRateUnitString( this.m_lastFUnit ),
			                                                                           this.getFlowRateUnitString( this.m_funit ) );

			Dictionary<string,object> data = new Dictionary<string, object>
			                                 	{
			                                 		{ "VolumetricFlowratePerArea", this.m_volumetricFlowratePerArea }
			                                 	};
			// Only the per-area value is sent, so the view refreshes just that field.
			CommandEventArgs ceargs = this.CreateCommandEventArgs( "ReloadData", data );
			this.FireModelPropertyChanged( this, ceargs );
		}

		#endregion Instance Methods 
	}
}
