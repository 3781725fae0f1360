using System;
using System.Text;
using IronPython.Hosting;
using Microsoft.Scripting.Hosting;

namespace Welvoro.Comm.Gui.UserControls
{
    /// <summary>
    /// An interactive Python session on IronPython: each piece of code runs in one scope, and what
    /// it prints, or the error it raises, goes to Output.
    /// </summary>
    public class PythonShell
    {
        private readonly ScriptEngine m_engine;
        private readonly ScriptScope m_scope;
        private readonly ShellStream m_output;

        /// <param name="redirectOutput">Sends the session's standard output and error to Output.</param>
        public PythonShell(bool redirectOutput)
        {
            m_output = new ShellStream();
            m_engine = Python.CreateEngine();
            m_scope = m_engine.CreateScope();
            if (redirectOutput)
            {
                m_engine.Runtime.IO.SetOutput(m_output, Encoding.UTF8);
                m_engine.Runtime.IO.SetErrorOutput(m_output, Encoding.UTF8);
            }
        }

        public ShellStream Output => m_output;

        public ScriptScope Scope => m_scope;

        public void WriteStartString()
        {
            m_output.WriteText("IronPython " + m_engine.LanguageVersion + Environment.NewLine);
        }

        /// <summary>Runs the code; an expression's value is shown as the interactive prompt shows it.</summary>
        public void ExecuteCode(string code)
        {
            try
            {
                ScriptSource source = m_engine.CreateScriptSourceFromString(code, Microsoft.Scripting.SourceCodeKind.InteractiveCode);
                source.Execute(m_scope);
            }
            catch (Exception ex)
            {
                m_output.WriteText(m_engine.GetService<ExceptionOperations>().FormatException(ex));
            }
        }
    }
}
