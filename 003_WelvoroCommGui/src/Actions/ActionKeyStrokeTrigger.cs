/*
 * Matches "KeyStrokeAction" commands against a configured key stroke and, on a match, runs its
 * command children and then raises its own event. The key type, code, data, value and modifier
 * flags are state properties, so they are stored with the command. IsMatch decides whether a
 * stroke applies and leaves the field comparison to the inherited checkArgs; Run then does the
 * work. ActionMultiKeyStrokeTrigger derives from this class and reuses the same fields for one key
 * at a time.
 */
namespace Welvoro.Comm.Gui.Actions {
    using System.Collections.Generic;

    using Welvoro.Comm.Base;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Gui.Interfaces;
    using Welvoro.Comm.Gui.Singletons;
    using Welvoro.Comm.Specs;
    using Welvoro.Comm.Utils;

    public class ActionKeyStrokeTrigger : Welvoro.Comm.Gui.Actions.ActionGuiCommand, IActionKeyStrokeTrigger {
        [ System.ComponentModel.Category( "ActionKeyStrokeTrigger" ), System.ComponentModel.Description( "" ), StateProperty( FieldTypes.StringList )]
        public KeyStrokeActions KeyStrokeActionType {
            get {
                return m_keyStrokeType;
            }
            set {
                m_keyStrokeType = value;
            }
        }

        /// <summary>
		/// The key code associated with the trigger.
		/// </summary>
        [ StateProperty( FieldTypes.Text )]
        [ System.ComponentModel.Category("ActionKeyStrokeTrigger"), System.ComponentModel.Description("")]
        public string KeyCode {
            get {
                return m_keyCode;
            }
            set {
                m_keyCode = value;
            }
        }
        /// <summary>
		/// The key data associated with the trigger.
		/// </summary>
        [ StateProperty( FieldTypes.Text )]
        [ System.ComponentModel.Category("ActionKeyStrokeTrigger"), System.ComponentModel.Description("")]
        public string KeyData {
            get {
                return m_keyData;
            }
            set {
                m_keyData = value;
            }
        }

        /// <summary>
        /// The key value associated with the trigger.
        /// </summary>
        [ StateProperty( FieldTypes.Integer )]
        [ System.ComponentModel.Category("ActionKeyStrokeTrigger"), System.ComponentModel.Description("")]
        public int KeyValue {
            get {
                return m_keyValue;
            }
            set {
                m_keyValue = value;
            }
        }

        /// <summary>
        /// The alt key associated with the trigger.
        /// </summary>
        [ StateProperty( FieldTypes.Boolean )]
        [ System.ComponentModel.Category("ActionKeyStrokeTrigger"), System.ComponentModel.Description("")]
        public bool KeyAlt {
            get {
                return m_keyAlt;
            }
            set {
                m_keyAlt = value;
            }
        }

        /// <summary>
        /// The control key associated with the trigger.
        /// </summary>
        [ StateProperty( FieldTypes.Boolean )]
        [ System.ComponentModel.Category("ActionKeyStrokeTrigger"), System.ComponentModel.Description("")]
        public bool KeyControl {
            get {
                return m_keyControl;
            }
            set {
                m_keyControl = value;
            }
        }

        /// <summary>
        /// The shift key associated with the trigger.
        /// </summary>
        [ StateProperty( FieldTypes.Boolean )]
        [ System.ComponentModel.Category("ActionKeyStrokeTrigger"), System.ComponentModel.Description("")]
        public bool KeyShift {
            get {
                return m_keyShift;
            }
            set {
                m_keyShift = value;
            }
        }

        /// <summary>
		/// Constructor.
		/// </summary>
        public ActionKeyStrokeTrigger() {
			m_commandKey = "KeyStrokeTrigger";
            // Only the action type, the key code and the three modifier flags are listed here, so
            // KeyData and KeyValue are stored but not named for matching.
            MatchingProperties = "KeyStrokeActionType,KeyCode,KeyControl,KeyAlt,KeyShift";
        }

        public override bool IsMatch( CommandEventArgs args ) {
            // A stroke is considered only when the command name fits, the payload is a
            // string-keyed dictionary and no earlier handler has set Handled. In any other case
            // the method returns false without calling checkArgs.
            if ( args.CommandName == "KeyStrokeAction" && args.Data is Dictionary<string, object> && !args.Handled ) {
                Dictionary<string, object> data         = args.Data;
                // A fresh list is handed to checkArgs on every call and dropped afterwards, so
                // nothing about a failed match is kept between strokes.
                List<string>               matchfailure = new List<string>();

                if ( checkArgs( data, matchfailure ) == true ) {
                    return true;
                }
            }

            return false;
        }

        public override void Run( ICommBase caller, CommandEventArgs args ) {
            // Children are fetched with false and run in their listed order with the same caller
            // and arguments, before the event is raised.
            foreach( ICommandBase child in GetCommChildren<ICommandBase>( false ) ) {
                child.Run( caller, args );
            }

            // The event is raised after every child has run. Handled is not set here, so later
            // handlers can still see the stroke.
            RaiseEvent( this, args.Context );
        }

        /// <summary>
        /// Defaults to KeyUp, so a trigger with no stored type compares against KeyUp.
        /// </summary>
        protected KeyStrokeActions m_keyStrokeType = KeyStrokeActions.KeyUp;

        protected string m_keyCode = string.Empty;

        protected string m_keyData = string.Empty;
        protected int    m_keyValue = 0;
        protected bool   m_keyAlt   = false;
        /// <summary>
        /// Control and shift start as false, like alt, because false is the default value of bool.
        /// </summary>
        protected bool   m_keyControl;
        protected bool   m_keyShift;
    }
}
