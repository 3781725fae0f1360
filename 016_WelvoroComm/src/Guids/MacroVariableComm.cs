/*
 * A macro-variable document that, when built, creates three named children: "Data" and "Results"
 * containers and a "Frequency" DoubleComm. The Data, Results and Frequency properties look those
 * children up by name and cast them. Most other members are state-persisted settings that are
 * simply stored. InitializeVariable registers this document's GUID with the application's data
 * system once for each comma-separated entry in ListenerPaths. TestVariable returns false, and
 * UpdateVariable, HandleCommandEvent and RaiseEvent do nothing.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms.Design;

using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Atoms;

namespace Welvoro.Comm.Guids
{
	public partial interface IMacroVariableComm : IDocumentComm
	{
		/// <summary>
		/// Read-only in the interface; the container itself is created by the constructor and
		/// reached by name.
		/// </summary>
		IContainerComm Data { get; }
		IContainerComm Results { get; }

		string MimeType { get; set; }

		string ThreadId { get; set; }
	}

	public class MacroVariableComm : DocumentComm, IMacroVariableComm, IBasicCommandHandler
	{
		#region ICMacro Specific Members

		private IDictionary<string, object> m_variables;
		private string m_imports;
		private string m_bodyText;
		private string m_variableText;

		private string m_variablePaths;
		private string m_variableNames;

		private string m_inputLabels;
		private string m_inputLists;
		private string m_inputScript;
		private int m_numRuns;
		private string m_threadId;
		private string m_listenerPaths;
		private string m_scriptPaths;
		private bool m_isTemplate;
		private string m_resources;

		private MacroRunType m_runType;
        private ICommContext m_curContext;

		/// <summary>
		/// Gets a IContainerComm that acts as the container for the data stored in
		/// this macro. 
		/// </summary>
		public IContainerComm Data {
			get {
				// This depends on the "Data" child made in the constructor; if a child of another
				// type replaces it under that name, the cast throws.
				return (IContainerComm)this["Data"];
			}
		}

		/// <summary>
		/// Gets a IContainerComm that acts as the container for the results stored in
		/// this Macro.
		/// </summary>
		public IContainerComm Results {
			get {
				// Same as Data: this depends on the "Results" child keeping its name and container
				// type.
				return (IContainerComm)this["Results"];
			}
		}

		/// <summary>
		/// Gets the DoubleComm that holds the frequency of this macro.
		/// </summary>
		public DoubleComm Frequency {
			get {
				// The cast is to the concrete DoubleComm, so the constructor's "Frequency" child
				// must not be replaced by another type.
				return (DoubleComm)this["Frequency"];
			}
		}

		#endregion

		private string m_mimeType;

		[StateProperty(FieldTypes.Text)]
		public string MimeType
		{
			get { return (m_mimeType); }
			set { m_mimeType = value; }
		}


		[Category("Macro Variable"), Description("")]
		[StateProperty(FieldTypes.Text)]
		public virtual string VariableText {
			get { return m_variableText; }
			set { m_variableText = value; }
		}

		[Category("Macro Variable"), Description("")]
		[StateProperty(FieldTypes.Text)]
		public virtual string Resource {
			get { return m_resources; }
			set { m_resources = value; }
		}

		[Category("Macro Variable"), Description("")]
		[StateProperty(FieldTypes.String50)]
		public virtual string ThreadId {
			get { return m_threadId; }
			set { m_threadId = value; }
		}

		[Category("Macro Variable"), Description("")]
		[StateProperty( FieldTypes.Text )]
		public virtual string ListenerPaths {
			get { return m_listenerPaths; }
			set { m_listenerPaths = value; }
		}
		private bool m_scriptEnabled = true;
		private bool m_isInitializedAtStart;
		private bool m_isDisabled;
		private bool m_isActive;
		[Category( "Macro Variable" ), Description( "" )]
		[StateProperty( FieldTypes.Boolean )]
		public bool IsInitializedAtStart
		{
			get {
				return m_isInitializedAtStart;
			}
			set {
				m_isInitializedAtStart = value;
			}
		}
		[Category( "Macro Variable" ), Description( "" )]
		[StateProperty( FieldTypes.Boolean )]
		public bool IsDisabled
		{
			get {
				return m_isDisabled;
			}
			set {
				m_isDisabled = value;
			}
		}
		[Category( "Macro Variable" ), Description( "" )]
		[StateProperty( FieldTypes.Boolean )]
		public bool IsActive
		{
			get {
				return m_isActive;
			}
			set {
				m_isActive = value;
			}
		}

		[Category("Macro Variable"), Description( "" )]
		[StateProperty( FieldTypes.String255 )]
		public string LogPath
		{
			get { return m_logPath; }
			set { m_logPath = value; }
		}

		/// <summary>
		/// Starts as an empty string, so LogPath returns empty rather than null until it is set.
		/// </summary>
		private string m_logPath = string.Empty;

		/// <summary>
		/// Starts as InScript, while the other enum properties start at their enum's zero value.
		/// </summary>
		private MacroVariableMode m_variableMode = MacroVariableMode.InScript;
		[Category( "MacroVariable" ), Description( "" )]
		[StateProperty( FieldTypes.String50 )]
		public MacroVariableMode VariableMode
		{
			get { return m_variableMode; }
			set { m_variableMode = value; }
		}


        private MacroVariableType m_variableType;
        [Category( "MacroVariable" ), Description( "" )]
		[StateProperty( FieldTypes.String50 )]
		public MacroVariableType VariableType
		{
			get { return m_variableType; }
			set { m_variableType = value; }
		}

        private MacroVariableUpdateType m_variableUpdateType;
        [Category( "MacroVariable" ), Description( "" )]
		[StateProperty( FieldTypes.String50 )]
		public MacroVariableUpdateType VariableUpdateType
		{
			get { return m_variableUpdateType; }
			set { m_variableUpdateType = value; }
		}

		private int m_numUpdates;
		[Category("MacroVariable"), Description("")]
		[StateProperty( FieldTypes.Integer )]
		public int NumUpdates
		{
			get { return m_numUpdates;  }
			set { m_numUpdates = value;  }
		}

		#region IMacroVariable Members

		private bool m_isReadOnly;
		private bool m_isHidden;
		[Category( "Macro Variable" ), Description( "" ), StateProperty( FieldTypes.Boolean )]
		public bool IsHidden
		{
			get {
				return m_isHidden;
			}
			set {
				m_isHidden = value;
			}
		}
		[Category( "Macro Variable" ), Description( "" ), StateProperty( FieldTypes.Boolean )]
		public bool IsReadOnly
		{
			get { return m_isReadOnly;  }
			set { m_isReadOnly = value;  }
		}
		/// <summary>
		/// Unlike the properties around it, EventHandlingDepth has no StateProperty attribute.
		/// </summary>
		private int m_eventDepth;
		[Category( "Macro Variable" ), Description( "The depth of event handling calls." )]
		public virtual int EventHandlingDepth
		{
			get {
				return m_eventDepth;
			}
			set {
				m_eventDepth = value;
			}
		}

		#endregion
		/// <summary>
		/// Constructor that creates an instance of MacroVariableComm holding its
		/// Data, Results and Frequency children.
		/// </summary>
		public MacroVariableComm() : base() {
			// The names given here are the keys that Data, Results and Frequency later use to find
			// these children.
			this.Add(new SimpleContainerComm() { Name = "Data" });
			this.Add(new SimpleContainerComm() { Name = "Results" });
			this.Add(new DoubleComm() { Name = "Frequency" });
		}

		public void InitializeVariable(ICommContext context)
		{
			// This needs context.CurrentApplication to be set, and the data system is fetched
			// again on every call.
			IDataSystem dataSystem = context.CurrentApplication.GetDataSystem( context );
			
			// For example, ListenerPaths "Sales.Q1,Alerts" gives two labels, and so two
			// AddDataItem calls that each store this GUID under the name "MacroVariable".
			List<string> refreshLabels = StringUtilities.SplitByComma(ListenerPaths);
			foreach( string label in refreshLabels ) {
				// Each label is passed as the group, with the literal "MacroVariable" as the item
				// name and this document's GUID as the data.
				dataSystem.AddDataItem(label,
					"MacroVariable", GUID,
					context );
			}
		}
        public void UpdateVariable(ICommContext context)
        {
		}

		public bool TestVariable(ICommContext context)
		{
			// Always false, whatever the context.
			return (false);
		}

        public void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
		}

		public void RaiseEvent(ICommBase sender, CommandEventArgs args)
		{
		}
	}
}
