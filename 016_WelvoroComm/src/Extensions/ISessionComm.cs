/*
 * Extends the recorder with session state: authentication, a reporter, a screen manager, a command
 * manager and stored command descriptors. It also offers two parameterless context getters, a
 * screen manager factory taking a context, and push and pop calls that take the same command and
 * context.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.AtomLists;

namespace Welvoro.Comm.Extensions
{
    public interface ISessionComm : IRecorderComm
    {
        AuthenticatorComm Authentication { get; set; }

        IReporter Reporter { get; set; }

        IScreenManagerComm ScreenManager { get; set; }

        CommandManager Commands { get; }

        ICommandDescriptorContainerComm StoredCommands { get; }

        ICommContext GetDefaultContext();
        ICommContext GetContext();
        IScreenManagerComm GetNewScreenManager(ICommContext context);
        void PushRunCommand(ICommandBase command, ICommContext context);
        void PopRunCommand(ICommandBase command, ICommContext context);
    }
}
