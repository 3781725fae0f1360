/*
 * Base for execution containers that deal with documents of type T. It stores the attention type
 * it handles, the sort settings and a pending-update flag. The request and update handlers mark
 * the container as pending, and the next run acts on that flag. In run, the base run executes
 * first; if nothing is pending, the doUpdateCheck hook may set the flag; once the flag is set, the
 * IReferenceHolderComm children are cleared and the flag is reset. The request handlers return a
 * new document list to the caller.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;

using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Extensions
{
	public interface IApplicationAttentionContainer : IExecutionContainer
	{
		ApplicationAttentionType ApplicationAttention { get; set; }

		bool IsPendingUpdate { get; set; }
		bool IsSorted { get; set; }
		string SortKeys { get; set; }
		string SortDirections { get; set; }
	}

	public interface IApplicationAttentionContainer<T> : IApplicationAttentionContainer
		where T : IDocumentComm
	{
		List<T> HandleAttentionRequest2( ApplicationAttentionType type, IStateApplierTest test,
			bool resolve, ICommContext context );
		void HandleAttentionUpdate2( ApplicationAttentionType type, IStateApplierTest test,
			List<T> docs, ICommContext context );
		void HandleAttentionRefresh2( ApplicationAttentionType type, IStateApplierTest test, ICommContext context );
	}

	public abstract class ApplicationAttentionContainer<T> :
		ExecutionContainer, IApplicationAttentionContainer<T>
			where T : IDocumentComm
	{
		protected ApplicationAttentionType m_applicationAttention;

		/// <summary>
		/// The enum value is persisted through a String50 state field.
		/// </summary>
		[StateProperty( FieldTypes.String50 )]
		[Category( "ApplicationAttentionContainer" ), Description( "type to handle." )]
		public virtual ApplicationAttentionType ApplicationAttention
		{
			get { return m_applicationAttention; }
			set { m_applicationAttention = value; }
		}

		protected bool m_isSorted = false;
		protected string m_sortKeys;
		protected string m_sortDirections;
		/// <summary>
		/// Set by the update and request handlers and cleared by run after the held references are
		/// removed.
		/// </summary>
		protected bool m_isPendingUpdate;
		protected Dictionary<string, EventChain<EventHandledArgs>> m_eventChains;
		[StateProperty( FieldTypes.Boolean )]
		[Category( "ApplicationAttentionContainer" ), Description( "" )]
		public bool IsSorted
		{
			get { return m_isSorted; }
			set { m_isSorted = value; }
		}
		[StateProperty( FieldTypes.Boolean )]
		[Category( "ApplicationAttentionContainer" ), Description( "" )]
		public bool IsPendingUpdate
		{
			get { return m_isPendingUpdate; }
			set { m_isPendingUpdate = value; }
		}
		[StateProperty( FieldTypes.Text )]
		[Category( "ApplicationAttentionContainer" ), Description( "" )]
		public string SortKeys
		{
			get { return m_sortKeys; }
			set { m_sortKeys = value; }
		}
		[StateProperty( FieldTypes.Text )]
		[Category( "ApplicationAttentionContainer" ), Description( "" )]
		public string SortDirections
		{
			get { return m_sortDirections; }
			set { m_sortDirections = value; }
		}

		#region Constructors

		public ApplicationAttentionContainer()
			: base()
		{
		}
		#endregion
		#region IApplicationAttentionContainer<T> Members

		public virtual List<T> HandleAttentionRequest2( ApplicationAttentionType type, IStateApplierTest test,
			bool resolve, ICommContext context )
		{
			// A new list on each call, so the caller owns the result.
			List<T> docs = new List<T>();
			foreach( IApplicationAttentionContainer<T> container in GetCommChildren<IApplicationAttentionContainer<T>>( false ) ) {
			}
			return docs;
		}

		public virtual void HandleAttentionUpdate2( ApplicationAttentionType type,
			IStateApplierTest test, List<T> docs, ICommContext context )
		{
			foreach( IApplicationAttentionContainer<T> container in GetCommChildren<IApplicationAttentionContainer<T>>( false ) ) {
			}
			// The clearing is deferred: the next run sees this flag and removes the
			// IReferenceHolderComm children.
			IsPendingUpdate = true;
		}

		public virtual void HandleAttentionRefresh2( ApplicationAttentionType type, IStateApplierTest test, ICommContext context )
		{
			foreach( IApplicationAttentionContainer<T> container in GetCommChildren<IApplicationAttentionContainer<T>>( false ) ) {
			}
		}

		protected override void run( ICommBase caller, CommandEventArgs args )
		{
			// The base run finishes before the pending check, so anything the base adds is cleared
			// in the same pass.
			base.run( caller, args );

			// doUpdateCheck runs only when nothing is pending, so a container that is already
			// pending skips the check and goes straight to clearing.
			if( !IsPendingUpdate ) {
				doUpdateCheck( caller, args );
			} 
			// This is a separate if and not an else, so a flag set by doUpdateCheck is handled in
			// the same run.
			if( IsPendingUpdate ) {
				Clear<IReferenceHolderComm>();
				// Reset after clearing, so the next run starts with a fresh update check.
				IsPendingUpdate = false;
			}
		}

		#endregion

		/// <summary>
		/// Does nothing by default, so unless a subclass overrides it, only the handlers ever set
		/// IsPendingUpdate.
		/// </summary>
		protected virtual void doUpdateCheck( ICommBase caller, CommandEventArgs args )
		{
		}

		public virtual List<T> HandleAttentionRequest( string subgroup,
			IStateApplierTestGroup test, ICommContext context )
		{
			List<T> docs = new List<T>();
			foreach( IApplicationAttentionContainer<T> container in GetCommChildren<IApplicationAttentionContainer<T>>( false ) ) {
			}
			// Like HandleAttentionUpdate2, this marks the container for clearing on its next run.
			IsPendingUpdate = true;
			return docs;
		}
	}
}
