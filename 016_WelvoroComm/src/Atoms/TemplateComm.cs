using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;

namespace Welvoro.Comm.Atoms
{
    /// <summary>
    /// Contains a template/script that can be processed, with variable replacement before and after the script is run.
    /// </summary>
    public class TemplateComm : StringComm, ITemplateComm
    {
        /// <summary>
        /// Set to true to remove the new-line characters from the output of the compiled script.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        public bool RemoveNewLines
        {
            get { return m_removeNewLines; }
            set { m_removeNewLines = value; }
        }

        /// <summary>
        /// Gets or sets a boolean that determines whether we should execute script immediately or later.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        public bool ExecuteImmediately
        {
            get { return m_executeImmediately; }
            set { m_executeImmediately = value; }
        }

        /// <summary>
        /// Some text scripts allow the user to alternately use an entry that can be invoked directly.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        public bool UseScriptEntry
        {
            get { return m_useScriptEntry; }
            set { m_useScriptEntry = value; }
        }

        /// <summary>
        /// True if this script comm is allowed to run its process method.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        public bool ScriptEnabled
        {
            get { return m_scriptEnabled; }
            set { m_scriptEnabled = value; }
        }

        /// <summary>
        /// True if this script comm is not to pre-process variable replacements.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        public bool DoNotReplaceVariablesBefore
        {
            get { return m_doNotReplaceVariablesBefore; }
            set { m_doNotReplaceVariablesBefore = value; }
        }

        /// <summary>
        /// True if this script comm is not to replace the variables after the template has run.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        public bool DoNotReplaceVariablesAfter
        {
            get { return m_doNotReplaceVariablesAfter; }
            set { m_doNotReplaceVariablesAfter = value; }
        }

        /// <summary>
        /// True if we should pre-compile the source.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        public bool PreCompileSource
        {
            get { return m_preCompileSource; }
            set { m_preCompileSource = value; }
        }

        /// <summary>
        /// True to update the set of Variable Replacements before running the script.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        public bool KeepVariablesFresh
        {
            get { return m_keepVariablesFresh; }
            set { m_keepVariablesFresh = value; }
        }
        
        /// <summary>
        /// Gets or sets the mime type of the result of the script after executed.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        public string MimeType
        {
            get { return m_mimeType; }
            set { m_mimeType = value; }
        }

        /// <summary>
        /// Gets or sets the Header Info that is part of this script.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        public string HeaderInfo
        {
            get { return m_headerInfo; }
            set { m_headerInfo = value; }
        }

        /// <summary>
        /// Names the script engine to use for running this script.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        public string ScriptEngineName
        {
            get { return m_scriptEngineName; }
            set { m_scriptEngineName = value; }
        }

        /// <summary>
        /// Any errors that result from the processing of the script are stored here.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        public string Errors
        {
            get { return m_scriptErrors; }
            set { m_scriptErrors = value; }
        }

        /// <summary>
        /// Property that identifies the type of the substance represented by an instance of this class.
        /// </summary>
        [Category("Template"), Description("The type of the object.")]
        public override FieldTypes FieldType { get { return FieldTypes.Text; } }

        /// <summary>
        /// True if script running is enabled.
        /// </summary>
        private bool m_scriptEnabled = true;

        /// <summary>
        /// Compilation is on by default, but CompileSource only reports on it and does not read
        /// this flag.
        /// </summary>
        private bool m_preCompileSource = true;

        /// <summary>
        /// Default constructor for this class.
        /// </summary>
        public TemplateComm() : base()
        {
            // Both constructors set the same defaults, so a change to one must be repeated in the
            // other.
            IsDatabaseField = true;
            m_mimeType = string.Empty;
            m_spec.AtomType = AtomSpecTypes.StringType;
        }

        /// <summary>
        /// Constructor that sets the value of the script.
        /// </summary>
        /// <param name="val"></param>
        public TemplateComm(string val) : base()
        {
            Value = val;
            IsDatabaseField = true;
            m_mimeType = string.Empty;
            m_spec.AtomType = AtomSpecTypes.StringType;
        }

        /// <summary>
        /// Returns the engine group for the current context.
        /// </summary>
        /// <param name="context">The context that applies.</param>
        /// <returns>The script engine group, if any.</returns>
        public virtual IScriptEngineGroup GetEngineGroup(ICommContext context) { return getEngineGroup(context); }

        /// <summary>
        /// Determines if this script has a corresponding ScriptEntry that is separate from its own Value property.
        /// </summary>
        /// <param name="context">The context this will be run in.</param>
        /// <returns>True if there is a working ScriptEntry associated with this resource.</returns>
        public virtual bool IsCompiled(ICommContext context) { return bindCompiledEntry(context); }

        /// <summary>
        /// Creates a compiled version of the script, if not already compiled.
        /// </summary>
        [LaunchableMethod("Template")]
        public virtual string CompileSource(ICommContext context)
        {
            if (bindCompiledEntry(context))
            {
                Errors = string.Empty;
            }
            else
            {
                // Nothing is compiled here: text that ScriptMarkup recognises as script only
                // produces an error message, and plain template text gives no error.
                Errors = isScriptText(this.PreProcess(Value, context)) ? $"Python scripting has been removed, so script {this.Name} was not compiled." : string.Empty;
            }
            return Errors;
        }

        /// <summary>
        /// Called to handle variable replacement before and after the run of the internal script.
        /// </summary>
        /// <param name="str">The string to complete.</param>
        /// <param name="context">The context for the replacement.</param>
        /// <returns>The updated result.</returns>
        public static string ReplaceVariablesInString(string str, ICommContext context)
        {
            // A fresh instance carries default flags, so both replacement passes are enabled
            // regardless of any stored template's settings.
            var template = new TemplateComm();
            return template.PreProcess(str, context);
        }

        /// <summary>
        /// Called to handle variable replacement of local curent node variable before and after the run of the internal script.
        /// </summary>
        /// <param name="str">The string to complete.</param>
        /// <param name="comm">The object to look into to fix local variable.</param>
        /// <param name="context">The context for the replacement.</param>
        /// <returns>The updated result.</returns>
        public static string ReplaceLocalVariablesInString(string str, ICommBase comm, ICommContext context)
        {
            var template = new TemplateComm();
            // The current node is swapped in only for the replacement and then put back, so
            // placeholders resolve against the given node first. If PreProcess throws, the swapped
            // node stays in place because there is no finally.
            var save = context.CurrentNode;

            context.CurrentNode = comm;
            var transformed = template.PreProcess(str, context);

            context.CurrentNode = save;
            return transformed;
        }

        /// <summary>
        /// Static method for executing scripts.
        /// </summary>
        /// <param name="script">The script to be launched.</param>
        /// <param name="context">The context that applies.</param>
        /// <returns>The text resulting from the running of the script in.</returns>
        public static string RunTemplate(string script, ICommContext context)
        {
            // The engine name "Fast" selects the engine group that receives the completion notice,
            // since Process ends by notifying that group.
            var tc = new TemplateComm(script)
            {
                Name = "Static Template",
                ScriptEngineName = "Fast"
            };
            return tc.Process(context);
        }

        /// <summary>
        /// Executes pre-processing, script running, and post-processing if enabled.
        /// </summary>
        /// <param name="context">The current state object that further describes the data context.</param>
        /// <returns>The Text that results from the processed script.</returns>
        [LaunchableMethod("Template")]
        public virtual string Process(ICommContext context)
        {
            // Replacement happens in two passes, before and after the script, so placeholders that
            // the script writes into its output are also filled.
            string dataAfter;
            string dataBefore = this.PreProcess(Value, context);
            if (ScriptEnabled)
            {
                dataAfter = this.ProcessScript(dataBefore, context);
            }
            else
            {
                dataAfter = dataBefore;
            }

            string finalText = this.PostProcess(dataAfter, context);

            // The group is notified on every Process call, even when the script is disabled or
            // empty.
            NotifyGroupOfCompletion(finalText, context);

            return finalText;
        }

        /// <summary>
        /// Sends the final results to the scriptGroup for tracking and compilation.
        /// </summary>
        /// <param name="result">The final result.</param>
        /// <param name="context">The context that applies.</param>
        [LaunchableMethod("Template")]
        public virtual void NotifyGroupOfCompletion(string result, ICommContext context)
        {
            var scriptGroup = getEngineGroup(context);
            // The extra text sent with the result is formatted as "parent path,raw value", for
            // example "Root/Node,$(Name)".
            string additional = string.Format("{0},{1}", (this.Parent != null ? this.Parent.Path : "No Parent"), Value);
            scriptGroup.AddFinalResults(Name, result, additional, context);
        }

        /// <summary>
        /// Template method for pre-processing.
        /// </summary>
        /// <param name="text">The given text in to be processed.</param>
        /// <param name="context">The context that applies.</param>
        /// <returns>The script to be run.</returns>
        [LaunchableMethod("Template")]
        public virtual string PreProcess(string text, ICommContext context)
        {
            if (!DoNotReplaceVariablesBefore)
                return ReplaceVariables(text, true, context);

            return text;
        }

        /// <summary>
        /// Template method for post-processing.
        /// </summary>
        /// <param name="text">The given text in to be processed.</param>
        /// <param name="context">The context that applies.</param>
        /// <returns>The processed text..</returns>
        [LaunchableMethod("Template")]
        public virtual string PostProcess(string text, ICommContext context)
        {
            if (!DoNotReplaceVariablesAfter)
                return ReplaceVariables(text, false, context);

            return text;
        }

        /// <summary>
        /// Template method for running a script. This method is intended to be overriden by derived TemplateComms.
        /// </summary>
        /// <param name="script">The given text in to be processed.</param>
        /// <param name="context">The context that applies.</param>
        /// <returns>The output information.</returns>
        [LaunchableMethod("Template")]
        public virtual string ProcessScript(string script, ICommContext context)
        {
            // Script text is never run; it is reported as an error and yields an empty string,
            // while plain text is passed through as the result.
            if (isScriptText(script))
            {
                context.CurrentApplication.GetMessageLibrary().AddError("Script Not Run", $"Python scripting has been removed, so script {Name} ({(Parent != null ? Parent.Path : "No Parent")}) was not run.", context);
                return string.Empty;
            }
            return script;
        }

        /// <summary>
        /// Handy method overrideable by derived classes so that they can pick and choose whether the script begins with a known character,
        /// assuming that text that doesn't has no script.
        /// </summary>
        /// <param name="text">The text being inspected to determine if it is a script.</param>
        /// <returns>True if we determine this text is intended to be an actual script.</returns>
        protected virtual bool isScriptText(string text)
        {
            return ScriptMarkup.IsScript(text);
        }

        /// <summary>
        /// Executes the compiled version of the script internal to this script atom.
        /// </summary>
        /// <param name="context">The context that applies.</param>
        /// <returns>The result information.</returns>
        public virtual string Execute(ICommContext context)
        {
            // Falls back to the full Process path when no script entry can be bound, so both paths
            // end with a completion notice.
            if (!IsCompiled(context))
            {
                return this.Process(context);
            }

            // Only post-processing is applied here, because the compiled entry produces its own
            // text and there is no source to pre-process.
            string result = this.PostProcess(this.ExecuteCode(context), context);

            NotifyGroupOfCompletion(result, context);
            return result;
        }

        /// <summary>
        /// Runs the compiled entry for one of its functions: the function name and arguments are
        /// put in the context's data as "FunctionName" and "FunctionArgs" before the entry runs.
        /// When no entry is compiled the compile errors are returned.
        /// </summary>
        public virtual string ExecuteCompiledFunctionNonSpecific(string funcName, List<object> args, ICommContext context)
        {
            if (!IsCompiled(context))
            {
                return CompileSource(context);
            }
            context.AddDataItem("FunctionName", funcName);
            context.AddDataItem("FunctionArgs", args);
            return Execute(context);
        }

        /// <summary>
        /// The maximum depth to execute before causing a recursion error.
        /// </summary>
        private static long s_maxExecuteDepth = 10;

        /// <summary>
        /// The transient depth of the actual execution.
        /// </summary>
        private static long s_executeDepth = 0;

        /// <summary>
        /// Executes the compiled version of the script internal to this script atom.
        /// </summary>
        /// <param name="context">The context that applies.</param>
        /// <returns>The result information.</returns>
        public virtual string ExecuteCode(ICommContext context)
        {
            // The depth counter is static and shared by all instances and threads, so it limits
            // nesting of any template inside any other. With a limit of 10, the 10th nested call
            // throws.
            ++s_executeDepth;
            try
            {
                if (s_executeDepth >= s_maxExecuteDepth)
                {
                    throw new SystemException("Depth Recursion Exception in script execution: " + Name + ", " + Parent?.Path);
                }

                // Without a bound entry the result is empty, and the group is still notified of
                // that empty result.
                string result = m_compiledEntry ? this.runCompiledEntry(context) : string.Empty;
                if (RemoveNewLines)
                {
                    result = result.Replace(Environment.NewLine, string.Empty);
                }

                // Execute notifies the group again after post-processing, so a compiled run
                // reports twice.
                NotifyGroupOfCompletion(result, context);
                return result;
            }
            finally
            {
                --s_executeDepth;
            }
        }

        /// <summary>
        /// Binding is attempted once and only when UseScriptEntry is set; after it succeeds the
        /// flag stays true and the lookup is skipped.
        /// </summary>
        private bool bindCompiledEntry(ICommContext context)
        {
            ScriptEntry entry;
            if (!m_compiledEntry && UseScriptEntry && CompiledScripts.TryCreate(Name, out entry))
            {
                entry.SetAssociatedScript(this, context);
                m_compiledEntry = true;
            }

            return m_compiledEntry;
        }

        protected virtual IScriptEngineGroup getEngineGroup(ICommContext context)
        {
            // The engine group is cached on first use, so later changes to ScriptEngineName or to
            // the context do not affect this instance.
            if (m_scriptGroup == null)
            {
                if (!string.IsNullOrEmpty(ScriptEngineName))
                {
                    m_scriptGroup = context.CurrentMainApplication.GetScriptEngine(ScriptEngineName, context);
                }
                else
                {
                    m_scriptGroup = context.CurrentMainApplication.GetScriptEngine("", context);
                }
            }

            return m_scriptGroup;
        }

        /// <summary>
        /// Handles replacing variables in the given text and returning that output.
        /// </summary>
        /// <param name="toReplace">The text to process.</param>
        /// <param name="isPreProcess">True if we are pre-processing the text (before potential launching), and false if we are post-processing it (outputting anticipated status).</param>
        /// <param name="context">The context for the replacement.</param>
        /// <returns>The processed text.</returns>
        [LaunchableMethod("Template")]
        public virtual string ReplaceVariables(string toReplace, bool isPreProcess, ICommContext context)
        {
            // The context is stored because the Regex callback ReplaceVariableMatch cannot take it
            // as a parameter, which makes this method unsafe to call reentrantly with different
            // contexts.
            m_curContext = context;
            if (string.IsNullOrEmpty(toReplace))
            {
                return string.Empty;
            }

            if (isPreProcess && DoNotReplaceVariablesBefore || !isPreProcess && DoNotReplaceVariablesAfter)
            {
                return toReplace;
            }

            // The variable table is static and shared, so one instance with KeepVariablesFresh set
            // rebuilds it for every instance.
            if (m_variables == null || KeepVariablesFresh)
            {
                // Grab environment variables from 3 different potential sources.
                m_variables = DataUtilities.Merge<string, object>(Environment.GetEnvironmentVariables(EnvironmentVariableTarget.Machine), Environment.GetEnvironmentVariables(EnvironmentVariableTarget.User), Environment.GetEnvironmentVariables(EnvironmentVariableTarget.Process));
                m_variables["CurrentDirectory"] = Environment.CurrentDirectory;
            }

            // Matches "$(" followed by letters, digits, '-', '_', ':' or space, then ")". For
            // example, "$(USER NAME)" matches but "$(a.b)" does not.
            const string pattern = @"(\$\([-0-9A-Za-z_: ]+\))";
            if (Regex.IsMatch(toReplace, pattern))
            {
                return Regex.Replace(toReplace, pattern, ReplaceVariableMatch);
            }

            return toReplace;
        }

        /// <summary>
        /// Converts the match given to a template replacement.
        /// </summary>
        /// <param name="match">The text to process.</param>
        /// <returns>String that is the replacement of this text.</returns>
        public virtual string ReplaceVariableMatch(Match match)
        {
            // Strips the leading "$(" and trailing ")", so "$(Name)" becomes "Name".
            string fixVal = match.Value.Substring(2, match.Value.Length - 3);
            // The lookup order is environment variables, then global config, then named context
            // items, then properties of the current node. An earlier source shadows a later one
            // with the same name.
            if (m_variables.ContainsKey(fixVal)) // search for variables first...
            {
                return (string)m_variables[fixVal];
            }
            else if (Config.Instance.HasGlobalItem(fixVal)) // then Configuration global...
            {
                var val = Config.Instance.GetGlobalItem(fixVal);
                if (val is string) return (string)val;
                // A null global value would throw here.
                return val.ToString();
            }
            else if (m_curContext.GetNames().Contains(fixVal)) // then Context...
            {
                if (m_curContext.IsObject(fixVal))
                {
                    GuidPath guids = new GuidPath(m_curContext.GetObject(fixVal));
                    return guids.GetPathFromLastGuid();
                }
                return m_curContext.GetDataItem(fixVal).ToString();
            }
            else if (m_curContext.CurrentNode != null) // then Current Node...
            {
                if (m_curContext.CurrentNode is IContainerComm)
                {
                    object obj = (m_curContext.CurrentNode as IContainerComm).GetPropertyOrAtomValue(fixVal, false);
                    if (obj != null)
                    {
                        return obj.ToString();
                    }
                }
                else
                {
                    if (m_curContext.CurrentNode.GetProperty(fixVal) != null)
                    {
                        return m_curContext.CurrentNode.GetProperty(fixVal).ToString();
                    }
                }
            }

            // An unresolved placeholder becomes empty text rather than staying in place.
            return "";
        }
        
        private string runCompiledEntry(ICommContext context)
        {
            // The managers are published under "um" and "sm" before every run, so scripts can use
            // those names.
            context.AddDataItem("um", UnitsManager.Instance);
            context.AddDataItem("sm", SearchManager.Instance);
            if (m_localEntry.CanRun(context))
            {
                try
                {
                    m_localEntry.DoWork(context);
                }
                catch (Exception ex)
                {
                    context.CurrentApplication.GetMessageLibrary().AddException(ex, ex.ToString(), context);
                }
            }

            // Output is taken only from a CompiledScriptEntry; any other entry type yields an
            // empty string.
            return (m_localEntry as CompiledScriptEntry)?.TakeOutput() ?? string.Empty;
        }

        /// <summary>
        /// Set the compiled script entry independently. This class uses a general script entry to run whatever kind of script
        /// it is presented with.
        /// </summary>
        /// <param name="entry">The script entry to associate with this script Comm.</param>
        public void SetScriptEntry(ScriptEntry entry)
        {
            m_localEntry = entry;
        }

        /// <summary>
        /// Get a copy of the locally associated script entry.
        /// </summary>
        /// <returns>The script entry.</returns>
        public ScriptEntry GetScriptEntry()
        {
            return m_localEntry;
        }

        /// <summary>
        /// A static shared dictionary of variable replacement targets.
        /// </summary>
        private static IDictionary<string, object> m_variables;

        /// <summary>
        /// A local script entry (script alternative).
        /// </summary>
        private ScriptEntry m_localEntry;

        /// <summary>
        /// A boolean that is true if we have a compiled entry to use.
        /// </summary>
        private bool m_compiledEntry = false;

        /// <summary>
        /// The current context recorded from the last replace variables operation.
        /// </summary>
        private ICommContext m_curContext;

        /// <summary>
        /// If this is enabled, then we will use a separate compiled script that is otherwise compatible with the location where
        /// it is being run to run. If not, it will run the actual script specified in this comm.
        /// </summary>
        private bool m_useScriptEntry;

        /// <summary>
        /// True if not to replace variables at all.
        /// </summary>
        private bool m_doNotReplaceVariablesBefore;

        /// <summary>
        /// True if we are to not do a final variable replacement/update before giving a result.
        /// </summary>
        private bool m_doNotReplaceVariablesAfter;

        /// <summary>
        /// True if we are to refresh the set of variables before firing.
        /// </summary>
        private bool m_keepVariablesFresh;

        /// <summary>
        /// True if we should remove new lines from the script's output.
        /// </summary>
        private bool m_removeNewLines;

        /// <summary>
        /// True if we should execute script somewhat immediately, not waiting for the model to complete its operations.
        /// </summary>
        private bool m_executeImmediately;

        /// <summary>
        /// The information about the result of the script.
        /// </summary>
        private string m_mimeType;

        /// <summary>
        /// The information about all headers at the result of the script.
        /// </summary>
        private string m_headerInfo;

        /// <summary>
        /// The script engine name specific to this script.
        /// </summary>
        private string m_scriptEngineName;

        /// <summary>
        /// Encoded errors for the output of the script.
        /// </summary>
        private string m_scriptErrors;

        /// <summary>
        /// Local store of the script engine.
        /// </summary>
        private IScriptEngineGroup m_scriptGroup;
    }
}
