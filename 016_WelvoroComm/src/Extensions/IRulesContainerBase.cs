/*
 * A command holding string restrictions on action, test and object type, which compiles rules and
 * runs one by rule and action names in a context.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions
{
    public interface IRulesContainerBase : ICommandBase
    {
        string ActionRestriction { get; set; }

        string TestRestriction { get; set; }

        string ObjectTypeRestriction { get; set; }

        void RunRule(string rule, string action, ICommContext context);

        void CompileRules(ICommContext context);
    }
}
