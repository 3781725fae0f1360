/*
 * Base for path actions that assign property values before running. run first calls the path
 * search on DataPath and fetches the view spec. It then applies PropertyPaths, PropertyNames and
 * PropertyValues as parallel comma-separated lists and finally hands over to the base run.
 * Subclasses that override run without calling base.run skip these assignments.
 */
namespace Welvoro.Comm.Gui.Actions {
    using System;
    using System.Collections.Generic;

    using Welvoro.Comm.Atoms;
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Gui.Interfaces;
    using Welvoro.Comm.Gui.Singletons;
    using Welvoro.Comm.Singletons;
    using Welvoro.Comm.Utils;

    public abstract class ActionPathPropertyApply : Welvoro.Comm.Gui.Actions.ActionPath {
        /// <summary>
        /// The argument which holds the path to the target comm.
        /// </summary>
        [ StateProperty( FieldTypes.Text ), System.ComponentModel.Category( "Action" ), System.ComponentModel.Description( "The paths to the comms." )]
        public virtual string PropertyPaths {
            get {
                return m_propPaths;
            }
            set {
                m_propPaths = value;
            }
        }

        /// <summary>
        /// The argument which holds the name of the property to set.
        /// </summary>
        [ StateProperty( FieldTypes.Text ), System.ComponentModel.Category( "Action" ), System.ComponentModel.Description( "The names of properties." )]
        public virtual string PropertyNames {
            get {
                return m_propNames;
            }
            set {
                m_propNames = value;
            }
        }

        /// <summary>
        /// The argument which holds the value of the property to set.
        /// </summary>
        [ StateProperty( FieldTypes.Text ), System.ComponentModel.Category( "Action" ), System.ComponentModel.Description( "The values of properties." )]
        public virtual string PropertyValues {
            get {
                return m_propValues;
            }
            set {
                m_propValues = value;
            }
        }

        protected override void run( ICommBase caller, CommandEventArgs args ) {
        	SearchManager.Instance.PathSearch(DataPath, args.Context);
            GetViewSpec( args.Context );

            // All three lists must be set; if any of them is null or empty, nothing is assigned.
            if ( !string.IsNullOrEmpty( PropertyPaths ) && !string.IsNullOrEmpty( PropertyNames ) && !string.IsNullOrEmpty( PropertyValues ) ) {
                List<string> paths = StringUtilities.SplitByComma( PropertyPaths );
                List<string> names = StringUtilities.SplitByComma( PropertyNames );
                List<string> vals  = StringUtilities.SplitByComma( PropertyValues );

                // The lists are matched by position and applied only when their counts agree, so
                // any mismatch skips every assignment. For example, paths "p1,p2", names
                // "Text,Visible" and values "Hi,false" set p1's Text to "Hi" and p2's Visible to
                // "false".
                if ( paths.Count == names.Count && paths.Count == vals.Count ) {
                    for ( int i  = 0 ; i < names.Count ; ++i ) {
                        // A path that does not resolve to an IDocumentComm is skipped, and the
                        // loop goes on with the next triple.
                        IDocumentComm curr = FindObject<IDocumentComm>( paths[i], args.Context );

                        // The value is passed on as the text written in PropertyValues.
                        if ( curr != null )
                            curr.SetPropertyOrAtomValue( names[i], vals[i] );
                    }
                }
            }

            // The base run comes after the assignments, so it sees the new values.
            base.run( caller, args );
        }

        string m_propPaths;
        string m_propNames;
        string m_propValues;
    }
}
