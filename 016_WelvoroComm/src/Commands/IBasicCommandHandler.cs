/*
 * Minimal contract for objects that receive and raise command events, with a settable integer
 * depth for event handling.
 */
namespace Welvoro.Comm.Commands
{
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Context;

    /// <summary>
    /// Handlers receive the sending ICommBase and a CommandEventArgs.
    /// </summary>
    public delegate void CommandEventHandler(ICommBase sender, CommandEventArgs e);

    #region IBasicCommandHandler
    public interface IBasicCommandHandler
    {
        int EventHandlingDepth { get; set; }
        void HandleCommandEvent(ICommBase sender, CommandEventArgs args);
        void RaiseEvent(ICommBase sender, CommandEventArgs args);
    }
    #endregion
}
