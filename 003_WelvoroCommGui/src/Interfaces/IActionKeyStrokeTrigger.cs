/*
 * Contract for keystroke-triggered commands: action type, key code, data and value, and Alt,
 * Control and Shift flags.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Gui.Interfaces {
	public interface IActionKeyStrokeTrigger : ICommandBase{
		KeyStrokeActions KeyStrokeActionType{ get; set; }
		string KeyCode { get; set; }
		string KeyData { get; set; }
		int KeyValue { get; set; }
		bool KeyAlt{ get; set; }
		bool KeyControl{ get; set; }
		bool KeyShift{ get; set; }
	}
}
