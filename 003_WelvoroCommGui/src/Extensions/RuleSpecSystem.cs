/*
 * Dispatches rules either through a key index or through the base rule system. RefreshAccessKeys
 * rebuilds a map from each comma-separated key in a child container's RuleKeys to the containers
 * that declared it, and RunRule consults that map when the context carries a RuleKeys item,
 * falling back to the base implementation only when no key matched. CacheRun keeps named copies of
 * runs in the RecentRuns child, newest first.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;
namespace Welvoro.Comm.Gui.Extensions
{
    public class RuleSpecSystem : RuleSystemBase, IRuleSpecSystem
    {
        public IContainerComm RecentRuns
        {
            get 
            {
                return (IContainerComm)this["RecentRuns"];
            }
        }

        /// <summary>
        /// RecentRuns is added here under that name; the RecentRuns property and CacheRun both look
        /// the entry up by that name and cast it back.
        /// </summary>
        public RuleSpecSystem()
        {
            Add("RecentRuns", new SimpleContainerComm());
            m_directAccess = new Dictionary<string, List<IRulesContainer>>();
        }
        private Dictionary<string, List<IRulesContainer>> m_directAccess;
        /// <summary>
        /// Keeps one list per key and skips a container already listed under it, so a list, once
        /// created, is never empty and holds no duplicates.
        /// </summary>
        public virtual void AddDirectAccessKey(string key, IRulesContainer rule)
        {
            if (!m_directAccess.ContainsKey(key))
            {
                m_directAccess[key]= new List<IRulesContainer>();
            }
            List<IRulesContainer> rules = m_directAccess[key];
            if (!m_directAccess[key].Contains(rule))
            {
                rules.Add(rule);
            }
        }
        /// <summary>
        /// Returns the stored list itself, so changes to it alter the index; an unknown key yields
        /// a fresh empty list that is not stored.
        /// </summary>
        public virtual List<IRulesContainer> GetDirectAccess(string key)
        {
            if (m_directAccess.ContainsKey(key))
            {
                return m_directAccess[key];
            }
            return new List<IRulesContainer>();
        }

        /// <summary>
        /// Clears first, so keys dropped from a container's RuleKeys disappear; RuleKeys "a,b"
        /// registers the container under both a and b, and containers with null or empty RuleKeys
        /// are left out of the index.
        /// </summary>
        public virtual void RefreshAccessKeys()
        {
            m_directAccess.Clear();
            foreach (IRulesContainer child in GetCommChildren<IRulesContainer>(true))
            {
                if (!string.IsNullOrEmpty(child.RuleKeys))
                {
                    foreach (string key in child.RuleKeys.SplitByComma())
                    {
                        this.AddDirectAccessKey(key, child);
                    }
                }
            }
        }

        #region Adder methods

        [LaunchableMethodAttribute("Container")]
        public override bool CanAddObject(ICommBase itemComm) 
        {
            if (itemComm is IRulesContainer)
            {
                return true;
            }
            else
            { 
                return base.CanAddObject(itemComm); 
            }
        }

        #endregion

        public void CacheRun(IContainerComm run, string name)
        {
            IContainerComm runs = (IContainerComm)this["RecentRuns"];
            // Time parts are not zero-padded: with 3 cached runs at 9:05:07 and name X the copy is
            // named "3 9:5:7 (X)"; inserting at index 0 keeps the newest run first.
            string timeStr = System.DateTime.Now.Hour.ToString() + ":" + System.DateTime.Now.Minute.ToString() + ":" + System.DateTime.Now.Second.ToString();
            IContainerComm dupRun = (IContainerComm)run.Duplicate(string.Format("{0} {1} ({2})", runs.Count, timeStr, name));
            runs.Add(dupRun, 0);
        }


        /// <summary>
        /// The target is stored in the context as Target before dispatch, where
        /// RulesContainer.buildRuleArgs can fall back to it.
        /// </summary>
        public override void RunRule(IContainerComm target, string rule, string action, ICommContext context)
        {
            context.AddObjectItem("Target", target);
            bool handled = false;
            if (context.HasDataItem("RuleKeys"))
            {
                // Every listed key that has an entry runs all its containers, so a container
                // registered under two matching keys runs twice; keys with no entry are skipped.
                foreach (string key in ((string)context.GetDataItem("RuleKeys")).SplitByComma())
                {
                    if (m_directAccess.ContainsKey(key))
                    {
                        handled = true;
                        foreach (IRulesContainer ruleC in m_directAccess[key])
                        {
                            ruleC.RunRule(rule, action, context);
                        }
                    }
                }
            }
            // The base rule system runs only when no key matched, including when the context has
            // no RuleKeys item.
            if (!handled)
            {
                base.RunRule(target, rule, action, context);
            }
        }
    }
}
