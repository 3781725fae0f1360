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
        string ReplaceVariables(string toReplace, bool isPreProcess, ICommContext context);
        void SetScriptEntry(ScriptEntry entry);
    }
}
