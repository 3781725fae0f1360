/*
 * Rule system node that owns rule containers and a RuleCache child, wires event handlers to every
 * nested rule container at initialization, and passes compile and run requests to its direct
 * rule-container children. A run first stores the target in the context under Target. Each
 * container's rule arguments read it back from there, so the target has to arrive through these
 * RunRule methods.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions
{
    public class RuleSystemBase : SpecSystem, IRuleSystemBase
    {
        private IStateApplierContainer m_ruleCache = null;
        /// <summary>
        /// Created empty in the constructor and returned as-is through PathCacheData, so callers
        /// work on this same dictionary.
        /// </summary>
        private Dictionary<string, IRulesContainerBase> m_pathCache;
        private Dictionary<IStateApplierContainer, string> m_applierCache;

        public Dictionary<string, IRulesContainerBase> PathCacheData
        {
            get { return m_pathCache; }
        }
        /// <summary>
        /// This is a place to store and find (by variable name) objects that implement IStateApplier
        /// interface.
        /// </summary>
        public virtual IStateApplierContainer RuleCache
        {
            get { return m_ruleCache; }        
        }

        public RuleSystemBase()
        {
            m_pathCache = new Dictionary<string, IRulesContainerBase>();
            m_applierCache = new Dictionary<IStateApplierContainer, string>();
            m_ruleCache = new StateApplierContainer();
            m_ruleCache.Name = "RuleCache";
            this.Add(m_ruleCache);
        }

        [Base.LaunchableMethod("Container")]
        public override bool CanAddObject(Base.ICommBase itemComm)
        {
            bool result = false;
            // The name test admits the RuleCache container that the constructor adds, whatever its
            // type; any other child named RuleCache is admitted too.
            if (itemComm is IRulesContainerBase || itemComm.Name == "RuleCache")
            {
                result = true;
            }
            else
            {
                result = base.CanAddObject(itemComm);
            }
            return result;
        }


        [Base.LaunchableMethod("System")]
        public override void InitializeSystem(Context.ICommContext context)
        {
            base.InitializeSystem(context);
            // Passing true gathers rule containers at every depth, so nested ones get handlers
            // too, while CompileRules and RunRule visit only direct children.
            List<IRulesContainerBase> rules = GetCommChildren<IRulesContainerBase>(true);
            foreach (IRulesContainerBase rule in rules)
            {
                AddEventHandler(rule);
            }
        }

        public virtual void CompileRules(Context.ICommContext context)
        {
            List<IRulesContainerBase> rules = GetCommChildren<IRulesContainerBase>(false);
            foreach (IRulesContainerBase rule in rules)
            {
                rule.CompileRules(context);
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

        public virtual void RunRule(IContainerComm spec, string rule, string action)
        {
            // Uses the system's CurrentContext, which is the context that receives the Target
            // entry.
            this.RunRule(spec, rule, action, this.CurrentContext);
        }
    }
}
