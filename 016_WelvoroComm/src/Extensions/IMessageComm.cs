using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Extensions {
  // Message types must provide an instance of this interface 
  // This interface contains common types that make it easier to search for in the filesystem -> especially useful
  // for the search container
  // Messages are basically the "Events" of the system, some are simple notification events
  // some notify people of output such as forms, reports, graphs, etc
  public interface IMessageComm 
    : IGuidComm 
      {
    /// <summary>
    /// EventDate is a string, not a DateTime.
    /// </summary>
    string EventDate { get; set; }
    string Message { get; set; }
    string OriginalContext { get; set; }
    MessageKey Key { get; set; }
    string OriginatorInfo { get; set; }
    string DebugInfo { get; set; }
    bool IsRead { get; set; }

    // Used for altering how the notification delivers the message.  High priority messages
    // will bubble to the top, and messages could be configured to separate notification trees
    // a message tree with priority 0 could display in an area with a dialog(for new messages) and
    // could point to an in page event like a clear for 2 seconds notification
    // meanwhile messages that could show up intrusively would have a higher priority and could point to a tree that
    // force an event to be clicked open
    int Priority { get; set; }

    /// <summary>
    /// DoNotArchive and NotifyImmediately are independent flags.
    /// </summary>
    bool DoNotArchive { get; set; }

    bool NotifyImmediately { get; set; }

    /// <summary>
    /// Gives the message without formatting, as plain text.
    /// </summary>
    string GetPlainText();
  }
}
