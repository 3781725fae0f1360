using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using System;
using System.Collections.Generic;

namespace Welvoro.Comm.Gui.Actions {
    /// <summary>
    /// ActionRunStateApplier Class
    /// </summary>
    public class ActionRunStateApplier : ActionRunScript, IStateApplierAction {

        /// <summary>
        /// Initializes a new instance of the <see cref="ActionRunStateApplier"/> class.
        /// </summary>
        public ActionRunStateApplier() {
            CommandKey = "RunStateApplier";
        }
        /// <summary>
        /// Determines whether the specified <see cref="CommandEventArgs"/> args is match.
        /// </summary>
        /// <param name="args">The <see cref="CommandEventArgs"/> instance containing the event data.</param>
        /// <returns><c>true</c> if the specified <see cref="CommandEventArgs"/> args is match; otherwise, <c>false</c>.</returns>
        public override bool IsMatch(CommandEventArgs args) {
            return args.CommandName == CommandKey;
        }
        /// <summary>
        /// Runs the Action command.
        /// </summary>
        protected override void run(ICommBase sender, CommandEventArgs args) {
            var context = args.Context;
            context.CurrentNode = this;
            // The target is published as "ViewSpec" even when it is null.
            var targetSpec = this.GetTarget(args);
            context.AddObjectItem("ViewSpec", targetSpec);
            // Data is assumed to be a dictionary; a missing "RuleAction" is set to empty before
            // all entries are copied in.
            var data = args.Data;
            if (data.ContainsKey("RuleAction")) {
                context.AddDataItem("RuleAction", data["RuleAction"]);
            }
            else {
                context.AddDataItem("RuleAction", "");
            }
            foreach(var key in data.Keys) {
                context.AddDataItem(key, data[key]);
            }
            runScripts(context);
        }
        /// <summary>
        /// Direct entry point that skips command matching and data copying.
        /// </summary>
        public virtual void RunStateApplier(IViewSpec spec, ICommContext context) {
            context.CurrentNode = this;
            context.AddObjectItem("ViewSpec", spec);
            runScripts(context);
        }


    }
}
