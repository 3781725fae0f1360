/*
 * Extends the key stroke trigger to a sequence of keys that must be pressed one after another,
 * each within five seconds of the last accepted key. The position in the sequence is kept in
 * m_keyPressIndex. IsMatch loads the expected code into KeyCode and checks the stroke, and Run
 * advances the index and acts only when the last key of the sequence arrives.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Interfaces;
using System;
using System.Collections.Generic;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Gui.Actions {
    public class ActionMultiKeyStrokeTrigger : Welvoro.Comm.Gui.Actions.ActionKeyStrokeTrigger {
        public ActionMultiKeyStrokeTrigger()
            : base() {
            m_commandKey = "MultiKeyStrokeTrigger";
            m_keyCodes = new List<string>();

            MatchingProperties = "KeyCode,KeyControl,KeyAlt,KeyShift";
            m_dataArgPropertyNames = "CommandKey,ListKeyCodes,CurrentKeyIndex,KeyControl,KeyAlt,KeyShift";
            // Starting five seconds in the past means the first IsMatch sees more than five
            // seconds elapsed and begins at index 0.
            m_lastSuccess = DateTime.Now - new TimeSpan(0,0,5);
        }

        public override bool IsMatch( CommandEventArgs args ) {
            if ( args.CommandName != "KeyStrokeAction") {
                return false;
            }
            // A pause longer than five seconds since the last accepted key restarts the sequence.
            // With codes "A,B", if B is pressed six seconds after A, B is compared against A
            // again.
            if ( DateTime.Now - m_lastSuccess > new TimeSpan( 0,0,5) ) {
                m_keyPressIndex = 0;
            }
            // Sets the code that the inherited checkArgs compares against to the one expected at
            // the current position.
            KeyCode = m_keyCodes[m_keyPressIndex];

            // The action type is checked here explicitly because the constructor left
            // KeyStrokeActionType out of MatchingProperties.
            if ( args.CommandName == "KeyStrokeAction" && args.Data is Dictionary<string, object> && args.Data.ContainsKey("KeyStrokeActionType") &&
				( ( KeyStrokeActions)args.Data["KeyStrokeActionType"] == KeyStrokeActionType ) ) {
                if ( checkArgs( args.Data, new List<string>() ) == false ) {
                    // Any wrong key drops back to the start of the sequence.
                    m_keyPressIndex = 0;
                    return false;
                }
                m_lastSuccess = DateTime.Now;
                return true;
            } else {
                return false;
            }
        }
        public override void Run( ICommBase caller, CommandEventArgs args ) {
            // With codes "A,B,C", the matches of A and B only move the index to 1 and 2 and
            // return. The match of C moves it to 3, which equals the count, so the trigger fires.
            ++m_keyPressIndex;
            if ( m_keyPressIndex < m_keyCodes.Count ) {
                m_keyCode = m_keyCodes[m_keyPressIndex];
                return;
            }

            // Marking the stroke handled makes ActionKeyStrokeTrigger.IsMatch reject the same
            // arguments. The index is reset so that the next stroke is compared with the first
            // code again.
            args.Handled = true;
            m_keyPressIndex = 0;

            // Here the event is raised before the children run, which is the reverse of the order
            // in the single-stroke trigger.
            RaiseEvent( this, args.Context );

            foreach( ICommandBase child in GetCommChildren<ICommandBase>( false ) ) {
                child.Run( caller, args );
            }
        }

        /// <summary>
		/// The key codes associated with the trigger.
		/// </summary>
        [ StateProperty( FieldTypes.Text )]
        [ System.ComponentModel.Category("ActionMuliKeyStrokeTrigger"), System.ComponentModel.Description("")]
        public string ListKeyCodes {
            get {
                return StringUtilities.JoinByComma( m_keyCodes );
            }
            set {
                // The setter replaces the whole list from a comma-separated string; the current
                // index is not reset.
                m_keyCodes = StringUtilities.SplitByComma( value );
            }
        }

        /// <summary>
        /// The key code index.
        /// </summary>
        [ StateProperty( FieldTypes.Integer )]
        [ System.ComponentModel.Category("ActionMuliKeyStrokeTrigger"), System.ComponentModel.Description("")]
        public int CurrentKeyIndex {
            get {
                return m_keyPressIndex;
            }
            set {
                m_keyPressIndex = value;
            }
		}

        /// <summary>
        /// Whether the key sequence is an admin key stroke.
        /// </summary>
        [ StateProperty( FieldTypes.Boolean )]
        [ System.ComponentModel.Category("ActionMuliKeyStrokeTrigger"), System.ComponentModel.Description("")]
        public bool IsAdmin {
            get {
                return m_isAdminKeystroke;
            }
            set {
                m_isAdminKeystroke = value;
            }
        }

        protected List<string> m_keyCodes;
        protected int          m_keyPressIndex;
        bool m_isAdminKeystroke = false;

        DateTime m_lastSuccess;
    }
}
