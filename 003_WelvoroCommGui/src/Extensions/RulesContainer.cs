/*
 * Holds rule actions and nested rule containers and decides, per run, whether a named rule may
 * fire and what arguments it gets. canRunRule filters by object type, by a required context
 * variable and by a view-spec path, and buildRuleArgs then packs the action name and a target
 * container into RunRule command arguments. RuleKeys is the comma-separated list that
 * RuleSpecSystem.RefreshAccessKeys indexes this container under.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Singletons;


namespace Welvoro.Comm.Gui.Extensions
{
    public class RulesContainer : RulesContainerBase, IRulesContainer
    {
        protected string m_viewSpecPath;
        [StatePropertyAttribute(FieldTypes.Text)]
        public string ViewSpecPath
        {
            get { return m_viewSpecPath; }
            set { m_viewSpecPath = value; }
        }

        protected string m_ruleKeys;
        [StatePropertyAttribute(FieldTypes.Text)]
        [System.ComponentModel.Category("NodeViewSpec"),
        System.ComponentModel.Description("Keys to use to locate rules.")]
        public virtual string RuleKeys
        {
            get { return this.m_ruleKeys; }
            set { this.m_ruleKeys = value; }
        }

        private IRuleSpecSystem m_system;


        #region Adder methods

        /// <summary>
        /// Accepts rule actions, nested rule containers and state-applier containers; anything else
        /// is left to the base rule.
        /// </summary>
        [LaunchableMethodAttribute("Container")]
        public override bool CanAddObject(ICommBase itemComm) 
        {
            if (itemComm is IRuleAction || itemComm is IRulesContainer)
            {
                return true;
            }
            else if (itemComm is IStateApplierContainer)
            {
                return true;
            }
            else
            { 
                return base.CanAddObject(itemComm); 
            }
        }

        #endregion
        protected override bool canRunRule(string rule, string action, ICommContext context)
        {
            // The type filter applies only when the rule is a child here, is a ModelCommand with a
            // non-empty ForObjectType, and the context holds a non-empty ForObjectType string; the
            // rule is refused when CommFactory does not treat the context type as being of the
            // rule's type.
            if (this.Contains(rule))
            {
                ICommandBase ruleComm = (ICommandBase)this[rule];
                if (context.HasDataItem("ForObjectType") && ruleComm is ModelCommand && !string.IsNullOrEmpty(((ModelCommand)ruleComm).ForObjectType))
                {
                    object forObjectType = context.GetDataItem("ForObjectType");
                    if (forObjectType != null)
                    {
                        string tokenType = (string)forObjectType;
                        if (!string.IsNullOrEmpty(tokenType))
                        {
                            string ruleType = ((ModelCommand)ruleComm).ForObjectType;
                            if (!CommFactory.IsCommTypeOfType(tokenType, ruleType))
                            {
                                return false;
                            }
                        }
                    }
                }
            }
            // A configured variable name must appear among the context names, otherwise the rule
            // is refused.
            if (!string.IsNullOrEmpty(this.ViewSpecVariableName) &&
                !context.GetNames().Contains(this.ViewSpecVariableName))
            {
                return false;
            }
            // The path check acts only when the search finds exactly one object and the variable
            // name is set and present; it refuses when that object differs from the variable's
            // object and the context either has no ViewSpec entry or its ViewSpec is that found
            // object. Zero or several hits skip the check.
            if (!string.IsNullOrEmpty(ViewSpecPath))
            {
                List<ICommBase> obj = SearchManager.Instance.PathSearch(ViewSpecPath,context);
                if(obj.Count==1 && !String.IsNullOrEmpty(this.ViewSpecVariableName) &&
                    context.GetNames().Contains(this.ViewSpecVariableName) &&
                    obj[0] != context.GetObject(this.ViewSpecVariableName))
                {
                    if (!context.GetNames().Contains("ViewSpec") || obj[0] == context.GetObject("ViewSpec"))
                    {
                        return false;
                    }
                }
            }
            return true;
        }

        protected override CommandEventArgs buildRuleArgs(ICommandBase rule, string action, ICommContext context)
        {
            // The target is the context's ViewSpec object; when that is null, the Target entry set
            // by RuleSpecSystem.RunRule is used if it is a container, otherwise the target stays
            // null.
            IContainerComm target = (IContainerComm)context.GetObject("ViewSpec");
            if (target == null && context.GetObject("Target") is IContainerComm)
            {
                target = (IContainerComm)context.GetObject("Target");
            }
            IRuleAction ruleComm = (IRuleAction)rule;
            // Only the action name is passed in the data, under the RuleAction key.
            Dictionary<string, object> data = new Dictionary<string, object>();
            data["RuleAction"] = action;
            return new CommandEventArgs("RunRule", target, context, data);
        }
    }
}
