/*
 * Runs each template script child of the action in turn and keeps its output under a "Runs" child
 * container, one "Run" container per call. runScripts numbers the call from a counter shared by
 * all instances, runs each script through processScript, stores each output as a named string
 * entry, and hands the finished run to an editor view found in the context. CompileScripts can be
 * called beforehand to precompile the scripts that request it, reporting failures to the
 * application's message library.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using System;
using System.Linq;

namespace Welvoro.Comm.Gui.Actions {
    /// <summary>
    /// ActionRunScript Class
    /// </summary>
    public class ActionRunScript : ActionHandler, ICompileScript {
        /// <summary>
        /// The counter is shared across all ActionRunScript instances and is incremented under
        /// m_actionLock.
        /// </summary>
        private static int m_runNum;
        protected static object m_actionLock;
        
        /// <summary>
        /// Initializes static members of the <see cref="ActionRunScript"/> class.
        /// </summary>
        static ActionRunScript () {
            m_runNum = 0;
            m_actionLock = new object();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ActionRunScript"/> class.
        /// </summary>
        public ActionRunScript () {
            CommandKey = "RunScript";
        }

        /// <summary>
        /// Determines whether this instance can add object the specified item comm.
        /// </summary>
        /// <param name="itemComm">The item comm.</param>
        /// <returns><c>true</c> if this instance can add object the specified item comm; otherwise, <c>false</c>.</returns>
        public override bool CanAddObject (ICommBase itemComm) {
            // Accepts a child named "Runs" only while none exists, plus any template script; every
            // other child falls to the base rules.
            if (itemComm.Name == "Runs" && !Contains("Runs")) { return true; }
            if (itemComm is ITemplateComm) { return true; }
            return base.CanAddObject (itemComm);
        }

        /// <summary>
        /// Runs the Action command.
        /// </summary>
        protected override void run(ICommBase sender, CommandEventArgs args) {
            var context = args.Context;
            context.CurrentNode = this;
            runScripts(context);
        }
        /// <summary>
        /// Compiles the scripts.
        /// </summary>
        /// <param name="context">The context.</param>
        public virtual void CompileScripts(ICommContext context) {
            var scripts = this.GetCommChildren<ITemplateComm>(false);
            foreach(var script in scripts)
                if(!string.IsNullOrEmpty(script.ScriptEngineName)&& script.PreCompileSource && !script.IsCompiled(context)){
                    // An empty result means success: both text returned by CompileSource and a
                    // formatted exception count as errors and are reported in finally.
                    string compileResult = string.Empty;
                    try {
                        context.AddObjectItem("CallerScript", script);
                        compileResult = script.CompileSource(context);
                        context.CurrentApplication.IsRunningInDebugMode(context);
                    }
                    catch (Exception ex) {
                        compileResult = "Exception: " + ex.Message + "\n " + ex.StackTrace + "\n " + ex.Source + "\n";
                    }
                    finally {
                        if(!string.IsNullOrEmpty(compileResult)) {
                            // The message names this action's parent, so Parent is dereferenced
                            // here.
                            context.CurrentApplication.GetMessageLibrary().AddError("Script Compilation Error", string.Format("Script: {0}, {1}\n{2}", this.Parent.Name, DateTime.Now, compileResult), context);
                        }
                    }
                }
        }

        protected virtual void runScripts(ICommContext context) {
            lock (m_actionLock) {
                m_runNum++;
            }
            int runNum = m_runNum;
            // Runs is created on first use, and the results of every run keep accumulating in it,
            // since nothing here clears it.
            if (!this.Contains("Runs")) {
                var runs = new SimpleContainerComm() { Name = "Runs" };
                this.Add(runs);
            }
            var currentrun = new SimpleContainerComm() { Name = "Run" };
            ((IContainerComm)this["Runs"]).Add(currentrun);
            int scriptcount = 0;
            // The caller label is the parent's name; when there is no parent, the first script's
            // name is used, because later scripts find it already set.
            string caller = this.Parent != null ? this.Parent.Name : "";
            var scripts = this.GetCommChildren<ITemplateComm>(false);
            foreach (var c in scripts) {
                string result = processScript(c, context);
                // Names combine the per-run index, the run number and the script name, so the
                // second script "Check" in run 7 becomes "Script #1:7: Check".
                var scriptResult = new StringComm() { Name = string.Format("Script #{0}:{1}: {2}",scriptcount++, runNum,c.Name), Value=result };
                currentrun.Add(scriptResult);
                if(string.IsNullOrEmpty(caller)) {
                    caller = c.Name;
                }
            }
            // A run is reported only if it holds results and the context has an "EditorView"
            // object that is an IEditorViewSpec.
            if (currentrun.Count > 0) {
                object maybeEditor = context.GetObject("EditorView");
                if(maybeEditor is IEditorViewSpec) {
                    (maybeEditor as IEditorViewSpec).AddRuleRun(caller, currentrun, runNum, context);
                }
            }
        }
        /// <summary>
        /// Compiled scripts run through Execute and others through Process; either way the returned
        /// text becomes the stored result.
        /// </summary>
        protected virtual string processScript(ITemplateComm script, ICommContext context) {
            if(script.IsCompiled(context)) {
                return script.Execute(context);
            }
            return script.Process(context);
        }
    }



}
