/*
 * Declares the same three state-persisted strings as ActionExecutionContainer (action type, action
 * data and acceptable types) under its own interface. There is no run override, so running it
 * follows the ExecutionContainer base class. Because it implements IActionGroupExecutionContainer
 * and not IActionExecutionContainer, the child loop in ActionExecutionContainer.run does not pick
 * it up.
 */
using System.ComponentModel;

using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Extensions
{
	public interface IActionGroupExecutionContainer : IExecutionContainer
	{
		string ActionType { get; set; }
		string ActionData { get; set; }
		string AcceptableTypes { get; set; }
	}

	public class ActionGroupExecutionContainer : ExecutionContainer, IActionGroupExecutionContainer
	{
		/// <summary>
		/// Protected backing field, so subclasses can bypass the virtual property.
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
		[StateProperty( FieldTypes.Text )]
		[Category( "ActionsStateApplier" ), Description( "Name of the object" )]
		public virtual string AcceptableTypes
		{
			get { return m_acceptableTypes; }
			set { m_acceptableTypes = value; }
		}
	}
}
