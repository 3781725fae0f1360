using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;

namespace Welvoro.Comm.Gui.Actions {
    /// <summary>
    /// ActionRunRule Class
    /// </summary>
    public class ActionRunRule : ActionRunScript, IRuleAction {
        protected string m_objectVariableName;
        /// <summary>
        /// Gets or sets the name of the spec variable.
        /// </summary>
        /// <value>The name of the spec variable.</value>
        [StateProperty(Welvoro.Comm.Base.FieldTypes.Text)]
        [Category("ActionRunRule")]
        [Description("Name of variable in Context.")]
        public virtual string ViewSpecVariableName {
            get { return m_objectVariableName; }
            set { m_objectVariableName = value; }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ActionRunRule"/> class.
        /// </summary>
        public ActionRunRule() {
            CommandKey = "RunRule";
            m_objectVariableName = "";
        }

        /// <summary>
        /// Determines whether the specified <see cref="CommandEventArgs"/> args is match.
        /// </summary>
        /// <param name="args">The <see cref="CommandEventArgs"/> instance containing the event data.</param>
        /// <returns><c>true</c> if the specified <see cref="CommandEventArgs"/> args is match; otherwise, <c>false</c>.</returns>
        public override bool IsMatch(CommandEventArgs args) {
            // Matches only when the command data is a dictionary whose "RuleAction" entry equals
            // this action's Name, so several rules can share the "RunRule" command.
            var data = args.Data;
            var isMatch = args.CommandName == CommandKey && 
                (data != null && data.ContainsKey("RuleAction") && this.Name == (string)data["RuleAction"]);
            return isMatch;
        }
        /// <summary>
        /// Runs the Action command.
        /// </summary>
        protected override void run(ICommBase sender, CommandEventArgs args) {
            var context = args.Context;
            context.CurrentNode = this;
            ICommBase targetSpec = null;
            // A named context variable takes priority; otherwise the resolved target is used, and
            // with no target the existing "ViewSpec" in the context is kept.
            if(!string.IsNullOrEmpty(ViewSpecVariableName) && args.Context.GetNames().Contains( ViewSpecVariableName)) {
                targetSpec = context.GetObject(ViewSpecVariableName);
                context.AddDataItem("ViewSpecVariableName", ViewSpecVariableName);
            }
            else {
                targetSpec = this.GetTarget(args);
                if (targetSpec != null) {
                    context.AddObjectItem("ViewSpec", targetSpec);
                }
                else {
                    targetSpec = context.GetObject("ViewSpec");
                }
            }
            // Missing data counts as empty; "RuleAction" is always set, empty when absent, before
            // the remaining entries are copied in.
            var data = args.Data ?? new Dictionary<string, object>();
            if (data.ContainsKey("RuleAction")) {
                context.AddDataItem("RuleAction", data["RuleAction"]);
            }
            else {
                context.AddDataItem("RuleAction", "");
            }
            // Every data entry is copied into the context, so keys like "RuleAction" may be
            // overwritten with the same value.
            foreach (var key in data.Keys) {
                context.AddDataItem(key, data[key]);
            }
            context.AddDataItem("RunCommandName", args.CommandName);
            context.AddObjectItem("RunSender", sender);
            runScripts(context);
        }


        /// <summary>
        /// Direct entry point that bypasses command matching; the spec is published as both
        /// "Target" and "ViewSpec" for the scripts.
        /// </summary>
        public virtual void RunRule(string action, IViewSpec spec, ICommContext context) {
            context.CurrentNode = this;
            context.AddObjectItem("Target", spec);
            context.AddObjectItem("ViewSpec", spec);
            context.AddDataItem("RuleAction", action);
            runScripts(context);
        }


    }
}
