/*
 * Opens a monitor panel for the object named by objectId, and reuses an existing panel when one
 * already shows an object with the same GUID. Monitors live under the "MonitorDialogs" view of the
 * first entry in the application's "Dialogs" system. A new monitor is added there either on its
 * own or wrapped in a DockableDocumentViewSpec. The panel's GUI updates are suspended while it is
 * built or refreshed, and the whole refresh is framed by the long-operation start and end events.
 */
namespace Welvoro.Comm.Gui.Actions {
    using System;
	using System.Collections.Generic;

	using Welvoro.Comm.Base;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Specs;
    using Welvoro.Comm.Utils;
    using Welvoro.Comm.Gui.Interfaces;
    using Welvoro.Comm.Gui.Singletons;
    using Welvoro.Comm.Gui.ViewSpecs;

	public class ActionOpenObjectMonitorSpec : ActionPath {
        [ StateProperty( FieldTypes.Text )]
        [ System.ComponentModel.Category("ActionOpenObjectMonitorSpec")]
        [ System.ComponentModel.Description(".")]
        public virtual string PropertyGroup {
            get {
                return m_propGroup;
            }
            set {
                m_propGroup = value;
            }
        }

        [ StateProperty( FieldTypes.Boolean )]
        public virtual bool CannotBeDocked {
            get {
                return m_cannotBeDocked;
            }
            set {
                m_cannotBeDocked = value;
            }
        }

        protected override void doAction( string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args ) {
            ICommBase callObject = FindObject<ICommBase>( objectId, args.Context );
            FindObject<IViewSpec>( viewSpecId, args.Context );

            IViewSpec                                           controlView  = null;
            ObjectMonitorPanelViewSpec                          foundMonitor = null;

            // The casts expect "Dialogs" to be an IGuiSpecSystem whose element 0 is a view spec
            // with a "MonitorDialogs" child.
            IViewSpec   parent = ( IViewSpec ) ( ( IViewSpec ) ( ( IGuiSpecSystem ) args.Context.CurrentApplication["Dialogs"] )
                                                                                        [0] )["MonitorDialogs"];
            List<ObjectMonitorPanelViewSpec> monitors  = parent.GetCommChildren<ObjectMonitorPanelViewSpec>( true );
            bool                             notFound  = true;

            foreach( ObjectMonitorPanelViewSpec monitor in monitors ) {
                List<ICommBase> data = monitor.GetData( args.Context );

                // A monitor that holds no data cannot be compared and is skipped.
                if ( data.Count <= 0 ) {
                    continue;
                }

                ICommBase monitored = data[0];

                // Only the first data item is compared, by GUID. callObject is cast to IGuidComm
                // only after the monitored item has been shown to be one.
                if ( !( monitored is IGuidComm ) || ( ( IGuidComm ) monitored ).GUID != ( ( IGuidComm ) callObject ).GUID ) {
                    continue;
                }

                foundMonitor = monitor;
                // When the monitor sits inside a dockable document, the document is the view that
                // gets built, named and activated.
                controlView = ( monitor.Parent is DockableDocumentViewSpec ) ? ( IViewSpec ) monitor.Parent
                                  : monitor;

                notFound = false;
                break;
            }

            if ( notFound ) {
                IPreferencesComm preferences = ( IPreferencesComm ) args.Context.CurrentMainApplication["Preferences"];

                // A new monitor goes straight under parent when docking is forbidden or the
                // "General"/"Dock Monitors" preference is off. Otherwise it is wrapped in a new
                // dockable document.
                if ( m_cannotBeDocked || !preferences.GetPreferenceAsBool( "General", "Dock Monitors", CurrentContext) ) {
                    controlView                 = foundMonitor = new ObjectMonitorPanelViewSpec();
                    parent.Add( foundMonitor );
                } else {
                    // On this branch the new monitor is placed inside a dockable document.
                    DockableDocumentViewSpec docViewSpec = new DockableDocumentViewSpec();
                    controlView                          = docViewSpec;
                    foundMonitor                         = new ObjectMonitorPanelViewSpec();
                    docViewSpec.Add( foundMonitor );
                    parent.Add( docViewSpec );
                }

                // For example, an object of type "Pump" gets a new monitor named "Pump Monitor"; a
                // reused monitor keeps its name.
                foundMonitor.Name = callObject.Type + " Monitor";
            }

            if ( foundMonitor == null )
                return;

            // Label and data path are rewritten on both new and reused monitors. The data path is
            // built from the object's last GUID.
            foundMonitor.Label     = callObject.Name;
            foundMonitor.DataPath = new GuidPath( callObject ).GetPathFromLastGuid();
            fireStartLongOperationEvent( args.Context );

            // A new view runs the full build sequence in this order. A reused monitor without a
            // wrapper skips it, and a reused docked monitor rebuilds only its document wrapper.
            if ( notFound ) {
                foundMonitor.SuspendGuiUpdates( args.Context );

                controlView.BuildSpec( args.Context, true );
                controlView.InitializeSpec( args.Context, true );
                controlView.UpdateSpec( args.Context, true );
                controlView.Rebuild( args.Context, true );
                controlView.InitializeControl( args.Context, true );
            } else {
                foundMonitor.SuspendGuiUpdates( args.Context );
                if ( foundMonitor != controlView ) {
                    controlView.BuildSpec( args.Context, true );
                    controlView.InitializeSpec( args.Context, true );
                    controlView.UpdateSpec( args.Context, true );
                    controlView.Rebuild( args.Context, true );
                    controlView.InitializeControl( args.Context, true );
                }
            }

            // Reset and the value refresh happen on every path, still inside the window where
            // updates are suspended.
            controlView.Reset( args.Context, true );
            controlView.RefreshValues( args.Context, true );
            foundMonitor.ResumeGuiUpdates( args.Context );

            fireEndLongOperationEvent( args.Context );

            // A dockable wrapper is laid out first, then takes the monitor's name, label, resource
            // id and small icon, and is then activated with true. A monitor without a wrapper is
            // activated with false and laid out afterwards.
            if ( foundMonitor != controlView ) {
                controlView.PerformLayout( args.Context, true );
                controlView.Name                = foundMonitor.Name;
                controlView.Label               = foundMonitor.Label;
                controlView.ResourceId          = foundMonitor.ResourceId;
                controlView.SmallIconResource   = foundMonitor.SmallIconResource;

                controlView.Activate( args.Context, true);
            } else {
                foundMonitor.Activate( args.Context, false );
                foundMonitor.PerformLayout( args.Context, true );
            }
        }

        protected string m_propGroup;

        /// <summary>
        /// Defaults to true, so the "Dock Monitors" preference is consulted only when this flag is
        /// turned off.
        /// </summary>
        protected bool m_cannotBeDocked = true;
	}
}
