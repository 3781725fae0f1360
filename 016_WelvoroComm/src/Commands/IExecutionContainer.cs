/*
 * Contracts for a rule-driven command container and its actions. The container holds an
 * expression, rule and rule-key text, and containers for passed actions, failed actions and runs.
 * It also has flags for playing or copying actions to runs, a target object type and a priority
 * weight.
 */
#region Using Declarations

using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Expressions;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;
using System.Windows.Forms;
#endregion

namespace Welvoro.Comm.Commands
{
    #region IExecutionContainer
    public interface IExecutionContainer : ICommandBase, ICommandHandler
    {
        IExpressionBase Expression { get; set; }

        IContainerComm PassedActions { get; }
        IContainerComm FailedActions { get; }
        IContainerComm Runs { get; }

        String Rules { get; set; }
        String RuleKeys { get; set; }

        bool PlayActionsOnRun { get; set; }
        bool CopyToRunOnPass { get; set; }
        bool CopyToRunOnFailure { get; set; }

        String ForObjectType { get; set; }
        int PriorityWeight { get; set; }

        bool CanRunType( string type );

        void Initialize(ICommContext context);
        /// <summary>
        /// AddCommand takes an isPassed flag, matching the separate PassedActions and FailedActions
        /// containers.
        /// </summary>
        void AddCommand( ICommandBase command, bool isPassed );
        void AddRun( IGuidComm run );
        /// <summary>
        /// CopyToRun takes the run, a list of actions and a data path; PlayRun takes the run and
        /// CommandEventArgs.
        /// </summary>
        void CopyToRun(IRunResultComm run, List<ICommandBase> actions, string dataPath, ICommContext context);
        void PlayRun( IRunResultComm run, CommandEventArgs args );
    }
    #endregion

    #region IExecutionContainerAction
    /// <summary>
    /// Action contract that records an execution type string, a success flag and a result string.
    /// </summary>
    public interface IExecutionContainerAction : ICommandBase, ICommandHandler
    {
        String ExecutionType { get; set; }
        bool ExecutionSuccessfull { get; set; }
        String ExecutionResult { get; set; }
    }
    #endregion
}
