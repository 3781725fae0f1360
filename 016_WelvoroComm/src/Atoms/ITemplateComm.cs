/*
 * Declares a string atom whose template is turned into text against an ICommContext. It has
 * separate pre-processing, post-processing and script steps, variable replacement, and optional
 * compilation and execution through a named script engine.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Atoms
{
    /// <summary>
    /// A string atom holding a template that is processed against a context.
    /// </summary>
    public interface ITemplateComm : IAtomComm<string>
    {
        string Process(ICommContext context);
        string PreProcess(string text, ICommContext context);
        string PostProcess(string text, ICommContext context);
        string ProcessScript(string script, ICommContext context);
        /// <summary>
        /// isPreProcess tells which of the two passes the replacement belongs to.
        /// </summary>
        string ReplaceVariables(string toReplace, bool isPreProcess, ICommContext context);
        void SetScriptEntry(ScriptEntry entry);
        ScriptEntry GetScriptEntry();
        string ScriptEngineName { get; set; }
        bool PreCompileSource { get; set; }
        bool IsCompiled(ICommContext context);
        string CompileSource(ICommContext context);
        string Execute(ICommContext context);
        string ExecuteCompiledFunctionNonSpecific(string funcName, List<object> args, ICommContext context);
    }
}
