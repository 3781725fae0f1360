/*
 * Macro document that is also a basic command handler. It holds script text blocks, namespace
 * imports, and listener and script paths. It has containers for variables, inputs and results,
 * start-up and run flags, a status, mode, run type and return type, and timing fields. Calls build
 * the full script, initialize, compile, run and test it.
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
    public enum MacroReturnType { None, SingleValue, SingleValueRestricted, MultipleValues, MultipleValuesRestricted }
    public enum MacroModeType { SingleExpression, Script, Template, ScriptEntry }
    public enum MacroRunType { RunOnce, Repeat, RepeatN, RepeatUntil, Scheduled }
    /// <summary>
    /// Uninitialized is 0, the default; the remaining values mark start and end points of
    /// initialization, script generation, compiling, running, listening and speaking.
    /// </summary>
    public enum MacroStatusType { Uninitialized, MacroInitializationStarted, MacroInitializationEnded, MacroVariablesSetup, MacroInputSetup, MacroReturnSetup, MacroInitialized, MacroGenerateScriptStarted, MacroGenerateScriptEnded, MacroCompileStarted, MacroCompileEnded, MacroRunStarted, MacroRunEndedOK, MacroRunEndedInFailure, MacroListeningStarted, MacroListeningEnded, MacroSpeakingStarted, MacroSpeakingEnded, MacroClosingOut }

    public interface IMacroComm : IDocumentComm, IBasicCommandHandler
    {
        string ImportNamespaces { get; set; }

        string CanDoWorkBlock { get; set; }

        string DoWorkBlock { get; set; }

        string FullText { get; set; }
        
        string ListenerPaths { get; set; }

        string ScriptPaths { get; set; }

        IContainerComm Variables { get; }
        
        IContainerComm Inputs { get; }
        
        IContainerComm Results { get; }

        bool IsInitializedAtStart { get; set; }

        ISpecSystem MacroSystem { get; }

        bool IsRunAtStart { get; set; }

        bool IsCompiledAtStart { get; set; }

        bool IsDisabled { get; set; }

        bool IsStoppingOthersAtStart { get; set; }

        bool IsRunOnGuiThread { get; set; }

        string ThreadId { get; set; }
        
        bool IsDebugOn { get; set; }

        bool IsGuiAvailable { get; set; }

        bool IsCompiled { get; set; }

        bool IsToGenerateViewSpecInputForm { get; set; }

        bool IsActive { get; set; }

        string LogPath { get; set; }

        MacroStatusType MacroStatus { get; set; }

        MacroModeType MacroMode { get; set; }

        MacroRunType RunType { get; set; }

        MacroReturnType ReturnType { get; set; }

        /// <summary>
        /// Get-only, so callers change frequency and maximum run time through the returned
        /// DoubleComm objects, not by assigning new ones.
        /// </summary>
        DoubleComm Frequency { get; }

        DoubleComm MaximumRunTime { get; }

        /// <summary>
        /// DateTime is a value type, so these run times can never be null.
        /// </summary>
        DateTime LastSuccessfulRun { get; set; }

        DateTime LastFailedRun { get; set; }
        
        DateTime LastRunStarted { get; set; }

        DateTime RunOriginalStartTime { get; set; }
        
        DateTime NextRunStartTime { get; set; }

        int NumRuns { get; set; }
        
        int PortId { get; set; }

        string GetFullScript(ICommContext context);

        void InitializeMacro(ICommContext context);

        void InitializeVariables(ICommContext context);

        /// <summary>
        /// Compiling and testing report a bool, while running returns nothing.
        /// </summary>
        bool CompileMacro(ICommContext context);
        
        void RunMacro(ICommContext context);

        bool TestMacro(ICommContext context);
    }
}
