namespace Welvoro.Comm.Gui.Interfaces {
	/// <summary>
	/// Names of GUI commands; each member's text is the command (event) name.
	/// </summary>
	public enum eCommandNames {
		YZeroIntersected,
		RequestShowTasks,
	}
	/// <summary>
	/// Command names of the key stroke actions and triggers.
	/// </summary>
	public enum KeyStrokeCommands {
		KeyStrokeAction,
		KeyStrokeTrigger,
		MultiKeyStrokeTrigger,
	}
	/// <summary>
	/// Command names of the notification center (the messages panel).
	/// </summary>
	public enum NotificationCenterCommands {
		MessageAdded,
	}
}
