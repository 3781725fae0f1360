/*
 * Drives a workflow whose steps are WorkflowNodeComm children. Play starts it at StartNodePath or
 * the first node, MoveNext and MoveBack follow each node's NextNode and PreviousNode, and Cancel
 * ends it. While active, each change of CurrentNode raises a Leaving event for the old node and
 * then an Entering event for the new one. getArgs turns LastChange and the current node's GUID
 * into a targeted WorkflowChange command that the nodes match on.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;
using System;
using System.Collections.Generic;

namespace Welvoro.Comm.Extensions
{
	public class WorkflowRootComm : ExecutionContainer, IWorkflowRootComm
	{
		private IWorkflowNodeComm m_currentNode;
		private WorkflowChange m_lastChange;
		private string m_startNode;
		private bool m_isActive;
		private bool m_isReadyToPlay;
		#region Properties
		[StateProperty(FieldTypes.String50)]
		public virtual WorkflowChange LastChange
		{
			get { return m_lastChange; }
			set { m_lastChange = value; }
		}

		[StateProperty(FieldTypes.Boolean)]
		public virtual bool IsReadyToPlay
		{
			get { return m_isReadyToPlay; }
			set { m_isReadyToPlay = value; }
		}

		[StateProperty(FieldTypes.Boolean)]
		public virtual bool IsActive
		{
			get { return m_isActive; }
			set { m_isActive = value; }
		}

		[StateProperty(FieldTypes.Text)]
		public virtual string StartNodePath
		{
			get { return m_startNode; }
			set { m_startNode = value; }
		}

		/// <summary>
		/// Ignored while inactive, and setting the same node raises nothing. Because the field
		/// changes only after the Leaving event, code reading CurrentNode during that event still
		/// sees the old node. For example, moving from A to B raises Leaving while A is current,
		/// then Entering with B.
		/// </summary>
		public virtual IWorkflowNodeComm CurrentNode
		{
			get { return m_currentNode; }
			set
			{
				if (this.IsActive)
				{
					if (m_currentNode != value)
					{
						if (m_currentNode != null)
						{
							LastChange = WorkflowChange.Leaving;
							RaiseEvent(this, CurrentContext);
						}
						m_currentNode = value;
						LastChange = WorkflowChange.Entering;
						RaiseEvent(this, CurrentContext);
					}
				}
			}
		}

		public virtual ITriggerBase InitializingActions
		{
			get {
				if (!Contains("InitializingActions"))
				{
					Add("InitializingActions", new SimpleCommandContainer());
				}
				return this["InitializingActions"] as SimpleCommandContainer;
			}
		}

		public virtual ITriggerBase FinalizingActions
		{
			get {
				if (!Contains("FinalizingActions"))
				{
					Add("FinalizingActions", new SimpleCommandContainer());
				}
				return this["FinalizingActions"] as SimpleCommandContainer;
			}
		}

		#endregion Properties

		public WorkflowRootComm()
		{
			//base dataarg names/values are in addition to data arg name/values in subcontained commands
			CommandKey = "WorkflowRoot";
			m_dataArgPropertyNames = "LastChange";
		}

		public override void Initialize(ICommContext context)
		{
			base.Initialize(context);
			var ds = context.CurrentApplication.GetDataSystem(context);
			ds.AddDataItem("WorkflowChange", "WorkflowRootComm", GUID, context);
			ds.AddDataItem("AdvanceWorkflow", "WorkflowRootComm", GUID, context);
			ds.AddDataItem("CancelWorkflow", "WorkflowRootComm", GUID, context);
			ds.AddDataItem("RecedeWorkflow", "WorkflowRootComm", GUID, context);
			ds.AddDataItem("AdvanceWorkflow", "WorkflowRootComm", GUID, context);
			ds.AddDataItem("StartWorkflow", "WorkflowRootComm", GUID, context);
			ds.AddDataItem("EndLongOperation", "WorkflowRootComm", GUID, context);
		}


		/// <summary>
		/// Prevents a workflow root from being nested inside another.
		/// </summary>
		public override bool CanAddObject(ICommBase itemComm)
		{
			if ((itemComm as IWorkflowRootComm) != null)
				return false;
			return base.CanAddObject(itemComm);
		}

		/// <summary>
		/// Only an append (insertAt -1) of a node, when nodes already exist, links the chain. For
		/// example, with A and B present, appending C sets B.NextNode to C's GUID and
		/// C.PreviousNode to B's GUID. The first node, or one inserted at an index, gets no links.
		/// </summary>
		public override void Add(ICommBase itemComm, int insertAt)
		{
			if (CanAddObject(itemComm))
			{
				List<IWorkflowNodeComm> comms = GetCommChildren<IWorkflowNodeComm>(false);
				if (insertAt == -1 && itemComm as IWorkflowNodeComm != null && comms.Count > 0)
				{
					var lastComm = comms[comms.Count - 1];
					base.Add(itemComm, -1);
					lastComm.NextNode = (itemComm as IWorkflowNodeComm).GUID;
					(itemComm as IWorkflowNodeComm).PreviousNode = lastComm.GUID;
				}
				else
				{
					base.Add(itemComm, insertAt);
				}

			}
		}

		/// <summary>
		/// Initializing actions run and the event is raised before activation. IsActive must be
		/// true before CurrentNode is set, because the setter ignores changes while inactive.
		/// StartNodePath is resolved relative to this root. If it does not resolve to a node, the
		/// workflow is active with no current node.
		/// </summary>
		public virtual void Play(ICommContext context)
		{
			LastChange = WorkflowChange.Initializing;
			if (Contains("InitializingActions"))
			{
				InitializingActions.Run(this, getArgs(context));
			}
			RaiseEvent(this, context);
			IsReadyToPlay = false;
			IsActive = true;
			if (!String.IsNullOrEmpty(StartNodePath))
			{
				context.CurrentNode = this;
				context.AddObjectItem("WorkflowRoot", this);
				ICommBase node = PathComm.FindObject(StartNodePath, context);
				if (node is IWorkflowNodeComm)
				{
					CurrentNode = node as IWorkflowNodeComm;
				}
			}
			else
			{
				if (this.Count > 0)
				{
					List<IWorkflowNodeComm> nodes = GetCommChildren<IWorkflowNodeComm>(false);
					if (nodes.Count > 0)
					{
						CurrentNode = nodes[0];
					}
				}
			}

		}

		/// <summary>
		/// The current node is cleared through the field, bypassing the setter, so no Leaving event
		/// is raised for it. IsReadyToPlay returns to true, and the reporter's progress is reset to
		/// zero.
		/// </summary>
		public virtual void Cancel(ICommContext context)
		{
			LastChange = WorkflowChange.Finalizing;
			if (Contains("FinalizingActions"))
			{
				FinalizingActions.Run(this, getArgs(context));
			}
			RaiseEvent(this, context);
			IsReadyToPlay = true;
			IsActive = false;
			m_currentNode = null;
			context.CurrentReporter.PercentEnd = 0;
			context.CurrentReporter.PercentValue = 0;
			System.Threading.Thread.SpinWait(1);
		}

		public virtual void MoveNext(ICommContext context)
		{
			if (IsActive)
			{
				// An empty NextNode on the current node, or no current node, ends the workflow.
				if (CurrentNode == null || String.IsNullOrEmpty(CurrentNode.NextNode))
				{
					Cancel(context);
				}
				else
				{
					// If NextNode does not resolve to a node, "as" yields null. The setter then
					// raises Leaving and an Entering event with no CurrentId, and the next
					// MoveNext cancels.
					CurrentNode = PathComm.FindObject(CurrentNode.NextNode, context) as IWorkflowNodeComm;
				}
			}
		}

		public virtual void MoveBack(ICommContext context)
		{
			if (IsActive)
			{
				string prevNode = CurrentNode != null ? CurrentNode.PreviousNode : null;
				// Unlike MoveNext, no current node or a missing or unresolved previous node leaves
				// the current node where it is.
				if (!String.IsNullOrEmpty(prevNode))
				{
					var prevNodeComm = PathComm.FindObject(prevNode, context) as IWorkflowNodeComm;
					if (prevNodeComm != null)
					{
						CurrentNode = prevNodeComm;
					}
				}
			}
		}

		/// <summary>
		/// The root handles no command events itself; its work is started through Play, MoveNext,
		/// MoveBack and Cancel.
		/// </summary>
		public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
		{
		}

		/// <summary>
		/// Builds the data that WorkflowNodeComm.HandleCommandEvent reads: LastChange as its enum
		/// name, and CurrentId only when a node is current. The result is a Targeted WorkflowChange
		/// command aimed at the target from buildTarget.
		/// </summary>
		protected override CommandEventArgs getArgs(ICommContext context)
		{
			//we need to pass the current node.
			Dictionary<string, Object> args = new Dictionary<string, object>();
			args["LastChange"] = this.LastChange.ToString();
			if (this.CurrentNode != null)
			{
				args["CurrentId"] = this.CurrentNode.GUID;
			}
			string target = buildTarget("WorkflowChange", context);
			return new CommandEventArgs("WorkflowChange", target, context, args, "", CommandMode.Targeted);
		}

		/// <summary>
		/// Only callers that implement IGuidComm may run the root's expression.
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
