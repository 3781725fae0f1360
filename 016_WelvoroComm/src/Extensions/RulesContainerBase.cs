/*
 * Rule container that holds commands, nested rule containers and scripts, and routes rule requests
 * down that tree. A run request must first pass canRunRule. It then runs the direct command child
 * whose name equals the rule, after building arguments from the context's Target entry and
 * checking IsMatch. Otherwise it hands the same request to every nested container. Compilation
 * goes to nested containers first, then to script children, and command events ignore the
 * restrictions and run every matching command child.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Commands;
namespace Welvoro.Comm.Extensions
{
    public class RulesContainerBase : CommandBase, IRulesContainerBase
    {
        protected string m_actionRestriction;
        protected string m_testRestriction;
        protected string m_objectVariableName;
        protected string m_objectTypeRestriction;

        [Base.StateProperty(Base.FieldTypes.String255)]
        public string ObjectTypeRestriction
        {
            get { return m_objectTypeRestriction; }
            set { m_objectTypeRestriction = value; }
        }

        [Base.StateProperty(Base.FieldTypes.String255)]
        public string ActionRestriction
        {
            get { return m_actionRestriction; }
            set { m_actionRestriction = value; }
        }

        [Base.StateProperty(Base.FieldTypes.String255)]
        public string TestRestriction
        {
            get { return m_testRestriction; }
            set { m_testRestriction = value; }
        }

        [Base.StateProperty(Base.FieldTypes.String500)]
        [System.ComponentModel.Category("RulesContainerBase")]
        [System.ComponentModel.Description("Name of variable in Context.")]
        public virtual string ViewSpecVariableName
        {
            get {return m_objectVariableName;}
            set {m_objectVariableName = value;}
        }

        /// <summary>
        /// Only the variable name starts as empty; the restriction strings start null, which the
        /// IsNullOrEmpty checks treat the same as empty.
        /// </summary>
        public RulesContainerBase()
        {
            m_objectVariableName = "";
        }

        [Base.LaunchableMethod("Container")]
        public override bool CanAddObject(Base.ICommBase itemComm)
        {
            bool result = false;
            if (itemComm is ICommandBase || itemComm is IRulesContainerBase || itemComm is Context.IStateApplierContainer)
            {
                result = true;
            }
            else
            {
                result = base.CanAddObject(itemComm);
            }
            return result;
        }

        public override void HandleCommandEvent(Base.ICommBase sender, CommandEventArgs args)
        {
            // Every direct command child whose IsMatch accepts the args runs, in child order; a
            // match does not stop the loop.
            List<ICommandBase> commands = this.GetCommChildren<ICommandBase>(false);
            foreach (ICommandBase command in commands)
            {
                if (command.IsMatch(args))
                {
                    command.Run(sender, args);
                }
            }
        }

        /// <summary>
        /// A rule can run only when it is a direct child or nested rule containers exist, and the
        /// action restriction is empty or equal to the action; the object type restriction never
        /// changes the result.
        /// </summary>
        protected virtual bool canRunRule(string rule, string action, Context.ICommContext context)
        {
            bool result = false;
            if (Contains(rule) || this.GetCommChildren<IRulesContainerBase>(false).Count > 0)
            {
                // Example: with ActionRestriction Save and action Load the result is false, so
                // neither the named command nor any nested container is visited.
                if (String.IsNullOrEmpty(this.ActionRestriction) || this.ActionRestriction == action)
                {
                    if (!String.IsNullOrEmpty(this.ObjectTypeRestriction))
                    {
                        context.HasObject("ObjectTypeRestriction");
                    }
                    result = true;
                }
            }
            return result;
        }

        protected virtual CommandEventArgs buildRuleArgs(ICommandBase rule, string action, Context.ICommContext context)
        {
            // Target is read from the context, where RunRule on the system stores it; the cast
            // throws if that entry holds an object that is not an IContainerComm.
            Base.IContainerComm target = (Base.IContainerComm)context.GetObject("Target");
            Dictionary<string, object> args = new Dictionary<string, object>();
            args["RuleAction"] = action;
            args["Target"] = target;
            // The rule parameter is not placed in the arguments; only RuleAction and Target go in,
            // under the event name RunRule.
            CommandEventArgs retVal =
                new CommandEventArgs("RunRule", this, context, args);
            return retVal;
        }

        protected virtual void runRule(ICommandBase rule, CommandEventArgs args)
        {
            rule.Run(this, args);
        }

        public virtual void CompileRules(Context.ICommContext context)
        {
            List<IRulesContainerBase> rules = this.GetCommChildren<IRulesContainerBase>(false);
            List<ICompileScript> scripts = this.GetCommChildren<ICompileScript>(false);
            // Both lists are taken before any compiling starts, and nested containers compile
            // before this container's scripts.
            foreach (IRulesContainerBase rule in rules)
            {
                rule.CompileRules(context);
            }
            foreach (ICompileScript script in scripts)
            {
                script.CompileScripts(context);
            }
        }

        public virtual void RunRule(string rule, string action, Context.ICommContext context)
        {
            if (canRunRule(rule, action, context))
            {
                // If a direct child carries the rule's name but is not a command, the request
                // falls through to the nested containers instead.
                if (this.Contains(rule) && this[rule] is ICommandBase)
                {
                    ICommandBase command = (ICommandBase)this[rule];
                    CommandEventArgs args = this.buildRuleArgs(command, action, context);
                    // IsMatch has the final say, so a named command can still be skipped without
                    // notice after the restrictions pass.
                    if (command.IsMatch(args))
                    {
                        this.runRule(command, args);
                    }
                }
                else
                {
                    List<IRulesContainerBase> rules = this.GetCommChildren<IRulesContainerBase>(false);
                    foreach (IRulesContainerBase childRule in rules)
                    {
                        childRule.RunRule(rule, action, context);
                    }
                }
            }
        }
    }
}
