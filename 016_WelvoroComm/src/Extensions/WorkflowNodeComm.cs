/*
 * A workflow step that runs its child commands only while it is its root's current node. It also
 * keeps optional entering and exiting action containers, which run when the root broadcasts a
 * WorkflowChange whose CurrentId is this node's GUID. NextNode and PreviousNode hold the strings
 * the root resolves when moving between steps. Initialize registers the node for the
 * WorkflowChange and EndLongOperation commands under its GUID.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using System;
using System.Linq;

namespace Welvoro.Comm.Extensions
{
	public class WorkflowNodeComm : ExecutionContainer, IWorkflowNodeComm
	{
		WorkflowCurrentStatus m_currentStatus;
		WorkflowMovementStatus m_movementStatus;
		string m_nextNode;
		string m_previousNode;

		#region Properties

		[StateProperty(FieldTypes.String50)]
		public virtual WorkflowCurrentStatus CurrentStatus
		{
			get { return m_currentStatus; }
			set { m_currentStatus = value; }
		}

		[StateProperty(FieldTypes.String50)]
		public virtual WorkflowMovementStatus MovementStatus
		{
			get { return m_movementStatus; }
			set { m_movementStatus = value; }

		}

		[StateProperty(FieldTypes.Text)]
		public virtual string NextNode
		{
			get { return m_nextNode; }
			set { m_nextNode = value; }
		}

		[StateProperty(FieldTypes.Text)]
		public virtual string PreviousNode
		{
			get { return m_previousNode; }
			set { m_previousNode = value; }
		}

		/// <summary>
		/// Created on first read, so HandleCommandEvent checks Contains before touching the
		/// property to avoid adding an empty container just by looking.
		/// </summary>
		public virtual ITriggerBase EnteringActions
		{
			get {
				if (!Contains("EnteringActions"))
				{
					Add("EnteringActions", new SimpleCommandContainer());
				}
				return this["EnteringActions"] as SimpleCommandContainer;
			}
		}

		public virtual ITriggerBase ExitingActions
		{
			get {
				if (!Contains("ExitingActions"))
				{
					Add("ExitingActions", new SimpleCommandContainer());
				}
				return this["ExitingActions"] as SimpleCommandContainer;
			}
		}

		#endregion Properties

		public WorkflowNodeComm()
		{
			m_nextNode = null;
			m_previousNode = null;
			//We cannot just copy all the children from the previous node to the next node. 
			//there can be multiple children on any given node making this impossible.
			//it would have to be handled by internal knowledge of the implementing workflow node,
			//or require handling by the enclosing workflow
			CopyToRunOnFailure = false;
			CopyToRunOnPass = false;

		}

		public override void Initialize(ICommContext context)
		{
			// Base initialization runs first; the data items are then registered under this node's
			// GUID.
			base.Initialize(context);
			var ds = context.CurrentApplication.GetDataSystem(context);
			ds.AddDataItem("WorkflowChange", "WorkflowNode", GUID, context);
			ds.AddDataItem("EndLongOperation", "WorkflowNode", GUID, context);
		}

		public virtual void UpdateStatus(ICommContext context)
		{

		}

		public virtual IWorkflowRootComm GetRootNode()
		{
			return GetCommParent<IWorkflowRootComm>();
		}

		/// <summary>
		/// Resolves the path through PathComm and returns null when the result is missing or not a
		/// workflow node.
		/// </summary>
		public virtual IWorkflowNodeComm GetNode(string path, ICommContext context)
		{
			ICommBase node = PathComm.FindObject(path, context);
			if (node is IWorkflowNodeComm)
			{
				return node as IWorkflowNodeComm;
			}
			return null;
		}

		/// <summary>
		/// Nested workflow nodes are always accepted. EnteringActions and ExitingActions are each
		/// accepted by name only while absent. Everything else is left to the base rule.
		/// </summary>
		public override bool CanAddObject(ICommBase itemComm)
		{
			if (itemComm is WorkflowNodeComm || (itemComm.Name == "EnteringActions" && !Contains("EnteringActions")))
			{

			}
			else if (itemComm.Name == "ExitingActions" && !Contains("ExitingActions"))
			{

			}
			else
				return base.CanAddObject(itemComm);
			return true;
		}

		public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
		{
			// Every node sees WorkflowChange events, but only the one whose GUID equals CurrentId
			// reacts. "Entering" runs the entering actions, and any other LastChange value, such
			// as Leaving, runs the exiting actions.
			if (args.CommandName == "WorkflowChange")
			{
				if (args.Data.ContainsKey("CurrentId"))
				{
					if ((string)args.Data["CurrentId"] == this.GUID)
					{
						WorkflowChange lastChange = Enum<WorkflowChange>.Parse((string)(args.Data["LastChange"]), false, true);
						if (lastChange == WorkflowChange.Entering)
						{
							if (Contains("EnteringActions"))
							{
								EnteringActions.Run(sender, args);
							}
						}
						else
						{
							if (Contains("ExitingActions"))
							{
								ExitingActions.Run(sender, args);
							}
						}
					}
				}
			}
			else if (this.GetRootNode().CurrentNode == this)
			{
				if (args.CommandName != "ExecutionContainerFinished")
				{
					args.Context.AddDataItem("CommandName", args.CommandName);
					args.Context.AddObjectItem("WorkflowNode", this);
					args.Context.AddObjectItem("WorkflowRoot", GetRootNode());
					Run(sender, args);
				}
				else
				{
					args.Context.AddDataItem("CommandName", args.CommandName);
					args.Context.AddObjectItem("WorkflowNode", this);
					args.Context.AddObjectItem("WorkflowRoot", GetRootNode());
					Run(sender, args);
				}
			}
		}

		/// <summary>
		/// Only callers that implement IGuidComm may run this node's expression.
		/// </summary>
		protected override bool canRunExpression(ICommBase caller, CommandEventArgs args)
		{
			if (caller is IGuidComm)
			{
				return true;
			}
			return false;
		}
	}
}
