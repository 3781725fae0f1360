/*
 * Base for actions that act on objects found by path. GetTargets resolves the TargetPaths text
 * through PathComm in the command's context, and GetTarget takes the first result. Because
 * GetTarget calls the virtual GetTargets, a subclass that overrides GetTargets, as ActionPlaySpec
 * does, changes GetTarget as well.
 */
namespace Welvoro.Comm.Gui.Actions {
    using System.Collections.Generic;

    using Welvoro.Comm.Base;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Atoms;
    using Welvoro.Comm.Gui.Interfaces;
    using Welvoro.Comm.Gui.Singletons;
    using Welvoro.Comm.Gui.ViewSpecs;

    public abstract class ActionPath : Welvoro.Comm.Gui.Actions.ActionGuiCommand, IActionPath {
        public virtual ICommBase GetTarget( CommandEventArgs args ) {
            List<ICommBase> targets = GetTargets( args );

            // An empty result, including one caused by an unset TargetPaths, yields null rather
            // than an exception.
            if ( targets.Count > 0 ) {
                return targets[0];
            } else {
                return null;
            }
        }

        public virtual List<ICommBase> GetTargets( CommandEventArgs args ) {
            List<ICommBase> targets = new List<ICommBase>();

            // A null or empty TargetPaths returns an empty list without running a search.
            if ( !string.IsNullOrEmpty( TargetPaths ) ) {
                targets.AddRange( PathComm.FindObjects( TargetPaths, args.Context ) );
			}

            return targets;
        }

        /// <summary>
        /// ActionRunCommand reads this as a comma-separated list of extra command names that also
        /// trigger it.
        /// </summary>
        [ StateProperty( FieldTypes.Text ), System.ComponentModel.Category( "ActionPath" ), System.ComponentModel.Description( "The commands that activates this." )]
        public virtual string TriggerCommands {
            get {
                return m_triggerCommands;
            }
            set {
                m_triggerCommands = value;
            }
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() {
            return m_dataList.GetEnumerator();
        }

        /// <summary>
        /// Forwards the interface property to the inherited TargetPaths implementation.
        /// </summary>
        string IActionPath.TargetPaths { get { return base.TargetPaths; } set {base.TargetPaths = value; } }

        private string m_triggerCommands = string.Empty;
    }
}
