using System.Collections;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Commands
{
    /// <summary>
    /// A command that runs its child actions when it is triggered.
    /// </summary>
    public interface ITriggerBase : ICommandBase, IEnumerable
    {
    }
}
