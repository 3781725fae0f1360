using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.Interfaces
{
	/// <summary>
	/// Editor spec that works on a copy of the data, committed by Apply or OK and discarded by
	/// Cancel.
	/// </summary>
	public interface IEditorViewSpec : IViewSpec
	{
		bool ActivateModal { get; set; }
		EditorStatus Status { get; set; }

		string CurrentEditingType { get; set; }

		string CloseResults { get; set; }

		void StartBusy( ICommContext context );
		void EndBusy( ICommContext context );

		/// <summary>
		/// GetRuleRuns gives each run's name, time and a text value.
		/// </summary>
		List<IRuleAction> GetRules( ICommContext context );

		List<CBTriplet<string, DateTime, string>> GetRuleRuns( ICommContext context );

		/// <summary>
		/// runNum tells apart repeated runs of the same rule.
		/// </summary>
		void AddRuleRun( string name, IContainerComm run, int runNum, ICommContext context );
		void AddRuleRunListener( IViewSpec spec );

		// indicates the editor can support adding to library or not.
		bool CanEditorAddToLibrary { get; set; }
		bool CanApply { get; set; }
		bool CanReset { get; set; }
		bool CanExport { get; set; }
		bool ShowName { get; set; }

		// manage if the document was embedded or not
		bool IsEmbedded { get; set; }

		// manage if is synchronized or not
		bool RemoveSynchronization { get; set; } // sometimes, under special circumstances we want to prevent the synchronization from occuring even if it is set by user (this then takes precedence over everything).

		// any rules that might want to be run before, after, or during the life span of the editor
		string RuleApplyPath { get; set; }
		string RuleRebuildPath { get; set; }
		string RuleBuildSpecPath { get; set; }
		string RuleUpdateSpecPath { get; set; }
		string RuleRefreshPath { get; set; }
		string RuleValidatePath { get; set; }
		string RuleBeforeCommit { get; set; }

		// cancel/restore to original
		void FireEditorRemove( System.Drawing.Point location, bool fireEvent );
		void FireEditorExport( bool fireEvent );
		void FireEditorCancel( bool fireEvent );
		void FireEditorOK( bool fireEvent );
		void FireEditorOKButton( bool fireEvent );
		void FireEditorApply( bool fireEvent );
		void FireEditorReset( bool fireEvent );
		void FireEditorNameReserveRequest( string name, bool fireEvent );
		void FireEditorDefault( bool fireEvent );
		void FireEditorSynchronize( bool fireEvent );
		void FireEditorAction( string editorChangeType, bool fireEvent, ICommContext context );

		/// <summary>
		/// Must run before GetWorkingData or GetGuiAid return usable data.
		/// </summary>
		void InitializeDataHandlers( ICommContext context );
		ICommBase GetWorkingData();
		IGuiSetupAid GetGuiAid();

		//To be overridden by derived classes to build, fill, refresh, etc working data
		void ApplyValuesToCopy( ICommContext context, bool recurse );
		void RefreshValuesFromCopy( ICommContext context, bool recurse );

		void ForceCancel( ICommContext context );
	}
}
