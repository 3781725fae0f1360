/*
 * Holds an action's type, data and acceptable types as state-persisted strings and runs only after
 * a successful run. The run step looks up the "Run" object in the command context and stops unless
 * it is an IRunResultComm whose ResultSuccessfull is true. It then calls the onSuccessfullRun
 * hook, checks the result again, and finally runs each child IActionExecutionContainer with the
 * same caller and arguments. A subclass that overrides the hook can therefore set the result to
 * unsuccessful and so keep the children from running.
 */
using System.ComponentModel;

using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;

using Welvoro.Comm.Utils;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Extensions
{
	public interface IActionExecutionContainer : IExecutionContainer
	{
		string ActionType { get; set; }
		string ActionData { get; set; }
		string AcceptableTypes { get; set; }
	}

	public class ActionExecutionContainer : ExecutionContainer, IActionExecutionContainer
	{
		/// <summary>
		/// Protected so subclasses can read and write the value directly, without going through the
		/// virtual property.
		/// </summary>
		protected string m_actionType;
		[StateProperty( FieldTypes.String255 )]
		[Category( "ActionsStateApplier" ), Description( "Name of the object" )]
		public virtual string ActionType
		{
			get { return m_actionType; }
			set { m_actionType = value; }
		}


		protected string m_actionData;
		[StateProperty( FieldTypes.Text )]
		[Category( "ActionsStateApplier" ), Description( "Name of the object" )]
		public virtual string ActionData
		{
			get { return m_actionData; }
			set { m_actionData = value; }
		}


		protected string m_acceptableTypes;
		[StateProperty( FieldTypes.Text)]
		[Category( "ActionsStateApplier" ), Description( "Name of the object" )]
		public virtual string AcceptableTypes
		{
			get { return m_acceptableTypes; }
			set { m_acceptableTypes = value; }
		}


		/// <summary>
		/// Runs the action only when the current run result is successful.
		/// </summary>
		protected override void run(ICommBase caller, CommandEventArgs args)
		{
			// The || chain short-circuits, so the cast runs only after the context has the "Run"
			// object and the is test has passed; a missing object, another type or an unsuccessful
			// result each return before the hook runs.
			if( !args.Context.IsObject( "Run") || !( args.Context.GetObject( "Run" ) is IRunResultComm ) || !( (IRunResultComm)(args.Context.GetObject( "Run" ))).ResultSuccessfull )
				return;

			onSuccessfullRun( caller, args );

			// The result is read again because onSuccessfullRun may have changed it; if the hook
			// marked the run as failed, the child containers are skipped.
			if( !( (IRunResultComm)(args.Context.GetObject( "Run" ))).ResultSuccessfull )
				return;

			// Run is called on each child action container.
			foreach( IActionExecutionContainer container in GetCommChildren<IActionExecutionContainer>( false ) ) {
				// Children get the same args, so they all check the same "Run" result object in
				// the context.
				container.Run( caller, args ); 
			}
		}
		/// <summary>
		/// Does nothing by default; subclasses override it to do the action's work before the
		/// children run.
		/// </summary>
		protected virtual void onSuccessfullRun( ICommBase caller, CommandEventArgs args )
		{
		}
	}
}
