/*
 * System that finds script engine groups by name and passes rule runs to its direct rule-container
 * children, after storing the target in the context under Target.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions
{
    public class ShellSystem : SpecSystem, IShellSystem
    {
        public virtual IScriptEngineGroup GetEngine(string groupName, ICommContext context)
        {
            if (this.Contains(groupName))
            {
                return (IScriptEngineGroup)this[groupName];
            }
            else if (String.IsNullOrEmpty(groupName))
            {
                return (IScriptEngineGroup)this["Common"];
            }
            else
            {
                return null;
            }
        }

        public virtual void RunRule(IContainerComm target, string rule, string action, Context.ICommContext context)
        {
            context.AddObjectItem("Target", target);
            List<IRulesContainerBase> rules = GetCommChildren<IRulesContainerBase>(false);
            foreach (IRulesContainerBase rulesContainer in rules)
            {
                rulesContainer.RunRule(rule, action, context);
            }
        }
    }
}
