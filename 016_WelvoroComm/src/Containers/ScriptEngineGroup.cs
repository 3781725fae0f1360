/*
 * Runs expressions for a script engine and collects named results. AddFinalResults appends each
 * named result as a string entry to the OutFinal child container, capped at MaxFinalResults by
 * dropping entries from its front, and only counts unnamed ones. RunGenericExpression evaluates
 * only expressions for whose exact text CompiledExpressions has a delegate. It passes the
 * variables plus the context and converts the result to T. Any failure is reported to the
 * application's message library and yields default(T).
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Containers
{
    public class ScriptEngineGroup : DocumentComm, IScriptEngineGroup
    {
        private const int MaxFinalResults = 100;

        private int m_unnamedHits;

        [StateProperty(FieldTypes.Text)]
        public virtual int UnnamedHits
        {
            get { return m_unnamedHits; }
            set { m_unnamedHits = value; }
        }

        [System.ComponentModel.Browsable(false)]
        public IContainerComm OutFinal
        {
            get { return (IContainerComm)this["OutFinal"]; }
        }

        public ScriptEngineGroup()
        {
            this.Add(new SimpleContainerComm { Name = "OutFinal" });
        }

        [LaunchableMethod("ScriptEngine")]
        public virtual void AddFinalResults(string name, string results, string desc, ICommContext context)
        {
            if (!string.IsNullOrEmpty(name))
            {
                IContainerComm outFinal = this.OutFinal;

                // Drops the entry at index 0 until there is room, so the container stays at 100
                // entries or fewer. Example: with 100 present, one is removed and the new one
                // brings the count back to 100.
                while (outFinal.Count >= MaxFinalResults)
                {
                    outFinal.Remove(outFinal[0]);
                }

                StringComm comm = new StringComm(results);
                comm.Name = name;
                comm.Description = desc;
                outFinal.Add(comm);
            }
            else
            {
                // A null or empty name stores nothing and only increments the counter.
                this.m_unnamedHits++;
            }
        }

        [LaunchableMethod("ScriptEngine")]
        public virtual object RunExpression(string exp, Dictionary<string, object> variables, string retVariableName, ICommContext context)
        {
            object retVal = RunGenericExpression<object>(exp, variables, retVariableName, context);
            // The result is stored under "ScriptOutput" even when it is null because the
            // expression was blank, unsupported or failed.
            context.AddDataItem("ScriptOutput", retVal);
            return retVal;
        }

        [LaunchableMethod("ScriptEngine")]
        public virtual T RunGenericExpression<T>(string exp, Dictionary<string, object> variables, string retVariableName, ICommContext context)
        {
            // Null, empty or whitespace expressions return default(T) without an error report.
            if (string.IsNullOrWhiteSpace(exp))
            {
                return default(T);
            }

            if (!CompiledExpressions.TryGet(exp, out Func<IDictionary<string, object>, object> compiled))
            {
                bool first;
                // The set is static and shared by all instances and threads, hence the lock; each
                // distinct unsupported text is reported once per process, and ordinal comparison
                // treats texts differing in case as distinct.
                lock (s_reportedExpressions)
                {
                    first = s_reportedExpressions.Add(exp);
                }

                if (first)
                {
                    reportError("Expression not supported, so it was not evaluated (Python scripting has been removed): " + exp, context);
                }

                return default(T);
            }

            try
            {
                // The caller's dictionary is copied, so adding "context" leaves it unchanged; a
                // caller variable named "context" is replaced by the context.
                var arguments = new Dictionary<string, object>(variables);
                arguments["context"] = context;
                // convert runs inside the try, so a failed conversion is reported like an
                // evaluation error.
                return convert<T>(compiled(arguments));
            }
            catch (Exception e)
            {
                reportError(exp + "\n" + e.Message, context);
                return default(T);
            }
        }

        /// <summary>
        /// Returns the value unchanged when it already has type T and default(T) for null.
        /// Otherwise it uses Convert.ChangeType with the invariant culture on T, or on its
        /// underlying type for a nullable T. Example: the string "2.5" requested as double? becomes
        /// 2.5 whatever the user's culture.
        /// </summary>
        private static T convert<T>(object value)
        {
            if (value is T typed)
            {
                return typed;
            }

            if (value == null)
            {
                return default(T);
            }

            Type target = Nullable.GetUnderlyingType(typeof(T)) ?? typeof(T);
            return (T)Convert.ChangeType(value, target, System.Globalization.CultureInfo.InvariantCulture);
        }

        private static void reportError(string description, ICommContext context)
        {
            // With no context, application or message library the error is dropped without notice.
            if (context != null)
            {
                context.CurrentApplication?.GetMessageLibrary()?.AddError("Expression Error", description, context);
            }
        }

        private static readonly HashSet<string> s_reportedExpressions = new HashSet<string>(StringComparer.Ordinal);
    }
}
