/*
 * Carries search text, replace text and a search-only flag, true by default, as state properties.
 * Its doAction resolves the caller object from objectId and walks the same path as
 * ActionOpenObjectMonitorSpec to the "MonitorDialogs" view: the "Dialogs" entry cast to
 * IGuiSpecSystem, then its element 0, then the named child.
 */
namespace Welvoro.Comm.Gui.Actions {
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Specs;
    using Welvoro.Comm.Utils;
    using Welvoro.Comm.Gui.Interfaces;
    using Welvoro.Comm.Gui.Singletons;
    using Welvoro.Comm.Gui.ViewSpecs;

    public class ActionOpenSearchReplaceDialog : Welvoro.Comm.Gui.Actions.ActionGuiCommand {
        [ StateProperty( FieldTypes.Text )]
        [ System.ComponentModel.Category("ActionOpenSearchReplaceDialog")]
        [ System.ComponentModel.Description(".")]
        public virtual string SearchString {
            get {
                return m_search;
            }
            set {
                m_search = value;
            }
        }

        [ StateProperty( FieldTypes.Text )]
        [ System.ComponentModel.Category("ActionOpenSearchReplaceDialog")]
        [ System.ComponentModel.Description(".")]
        public virtual string ReplaceString {
            get {
                return m_replace;
            }
            set {
                m_replace = value;
            }
        }

        [ StateProperty( FieldTypes.Boolean )]
        public virtual bool IsSearchOnly {
            get {
                return m_isSearchOnly;
            }
            set {
                m_isSearchOnly = value;
            }
        }

        protected override void doAction( string objectId, string viewSpecId, ICommBase caller, CommandEventArgs args ) {
            ICommBase callObject = FindObject<ICommBase>( objectId, args.Context );
            FindObject<IViewSpec>( viewSpecId, args.Context );

            // If an entry along this path is missing or has a different type, the casts or
            // indexers throw.
            IViewSpec   parent = ( IViewSpec ) ( ( IViewSpec ) ( ( IGuiSpecSystem ) args.Context.CurrentApplication["Dialogs"] )
                                                                                        [0] )["MonitorDialogs"];
        }

        protected string m_search;
        protected string m_replace;

        protected bool m_isSearchOnly = true;
	}
}
