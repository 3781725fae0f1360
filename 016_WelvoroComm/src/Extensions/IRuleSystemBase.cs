/*
 * Rule spec system with a rule cache, a path-keyed dictionary of rule containers, rule
 * compilation, and two RunRule overloads, one of them without a context.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions
{
    public interface IRuleSystemBase : ISpecSystem
    {
        IStateApplierContainer RuleCache { get; }

        Dictionary<string, IRulesContainerBase> PathCacheData { get; }

        void CompileRules(ICommContext context);

        void RunRule(IContainerComm target, string rule, string action, ICommContext context);

        void RunRule(IContainerComm spec, string rule, string action);
    }
}
