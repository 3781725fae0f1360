/*
 * Spec system that returns a script engine group by its group name within a context.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.AtomLists;

namespace Welvoro.Comm.Extensions
{
    public interface IShellSystem : ISpecSystem
    {
        IScriptEngineGroup GetEngine(string groupName, ICommContext context);
    }
}
