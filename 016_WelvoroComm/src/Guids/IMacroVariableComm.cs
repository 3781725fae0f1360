/*
 * Macro variable that is a document and command handler. It has its text, listener paths,
 * start-up, disabled, active, read-only and hidden flags, a log path, a resource, a mode, a type
 * and an update kind, a get-only frequency and an update count, plus calls to initialize, update
 * and test it.
 */
using System;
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
    public enum MacroVariableMode { Input, InputResource, Result, InScript }
    public enum MacroVariableType { General, Expression, ScriptFromProperty, ScriptFromPath, ScriptFromFile, TemplateFromProperty, TemplateFromPath, TemplateFromFile }
    /// <summary>
    /// OnceOnly is 0, so an unset update type reads as OnceOnly.
    /// </summary>
    public enum MacroVariableUpdateType { OnceOnly, PropertyChange, ObjectAddOrRemoved, PreStandardAction, PostStandardAction, IncomingEvent, RestrictedIncomingEvent, FileChanged, DirectoryChanged }

    public partial interface IMacroVariableComm : IDocumentComm, IBasicCommandHandler
    {
        String VariableText { get; set; }
        
        String ListenerPaths { get; set; }

        bool IsInitializedAtStart { get; set; }

        bool IsDisabled { get; set; }

        bool IsActive { get; set; }

        bool IsReadOnly { get; set; }

        bool IsHidden { get; set; }

        string LogPath { get; set; }

        String Resource { get; set; }

        MacroVariableMode VariableMode { get; set; }
        
        MacroVariableType VariableType { get; set; }
        
        MacroVariableUpdateType VariableUpdateType { get; set; }

        /// <summary>
        /// Get-only, so the frequency is changed through the returned DoubleComm.
        /// </summary>
        DoubleComm Frequency { get; }

        int NumUpdates { get; set; }

        void InitializeVariable(ICommContext context);

        void UpdateVariable(ICommContext context);

        bool TestVariable(ICommContext context);
    }
}
