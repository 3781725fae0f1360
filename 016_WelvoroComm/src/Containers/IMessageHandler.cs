using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Containers
{
    /// <summary>
    /// Holds the message library that messages are reported to.
    /// </summary>
    public interface IMessageHandler
    {
        MessageLibrary GetMessageLibrary();
    }
}
