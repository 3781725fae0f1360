/*
 * Macro results document with a results mode, a results type, a group name, an expression, a
 * trigger container and an initialize call.
 */
using Welvoro.Comm.Commands;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Guids
{
    /// <summary>
    /// Append is 0, so it is the default results mode.
    /// </summary>
    public enum MacroResultsMode { Append, AppendIfNotExists, ReplaceIfExists, AppendOrReplaceIfExists, AppendOrReplaceIfExpression }
    public enum MacroResultsType { Standard, RunPostTriggers }

    public interface IMacroResultsComm : IDocumentComm
    {
        MacroResultsMode ResultsMode { get; set; }

        MacroResultsType ResultsType { get; set; }

        string MacroResultGroup { get; set; }

        string Expression { get; set; }

        IContainerComm Triggers { get; }

        void InitializeMacroResults(ICommContext context);
    }
}
