/*
 * Macro input that is a document and command handler. It has listener, parent and data paths, a
 * variable name, a label, read-only and disabled flags, and enums for how the input arrives, how
 * it is shown and what data it takes, plus calls to initialize and run it.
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
    public enum MacroInputDisplayType { Container, Input }
    /// <summary>
    /// GUI is 0, so an input's mode defaults to GUI.
    /// </summary>
    public enum MacroInputMode { GUI, StdIn, File, URI }
    public enum MacroInputDataType { ModelData, File, URI, Clipboard, EnvironmentVariable }

    public interface IMacroInputComm : IDocumentComm, IBasicCommandHandler
    {
        string ListenerPaths { get; set; }

        string InputParentPath { get; set; }

        string InputVariable { get; set; }

        MacroInputMode InputMode { get; set; }

        MacroInputDisplayType InputDisplayType { get; set; }

        MacroInputDataType InputDataType { get; set; }

        string InputLabel { get; set; }

        string InputDataPath { get; set; }

        bool IsReadOnly { get; set; }

        bool IsDisabled { get; set; }

        void InitializeMacroInput(ICommContext context);

        void RunMacroInput(ICommContext context);
    }
}
