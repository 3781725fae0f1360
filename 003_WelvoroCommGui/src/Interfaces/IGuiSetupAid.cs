using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.Comm.Gui.Interfaces
{
	/// <summary>
	/// Script-side helper for an editor that holds temporary data, view spec caches and setup
	/// status.
	/// </summary>
	public interface IGuiSetupAid : ICommandBase
	{
		/// <summary>
		/// Script request flags are read by the editor after a script run to decide on refresh or
		/// apply.
		/// </summary>
		bool ScriptRequestsRefresh { get; set; }
		bool ScriptRequestsApply { get; set; }

		bool ScriptRequestsRefreshFromCopy { get; set; }
		bool ScriptRequestsApplyToCopy { get; set; }

		/// <summary>
		/// Setting SkipScriptRun suppresses the next script run, and DiscontinueEventProcessing
		/// stops handlers later in the chain.
		/// </summary>
		bool SkipScriptRun { get; set; }

		bool DiscontinueEventProcessing { get; set; }

		bool LayoutHasChanged { get; set; }

		string ViewSpec { get; set; }

		GuiSetupStatus Status { get; set; }

		string LabelData { get; set; }

		Dictionary<string, string> LabelMap { get; set; }

		IViewSpec GetViewSpec( ICommContext context );

		IContainerComm Dependencies { get; }

		IContainerComm GuiGroups { get; }

		IContainerComm Log { get; }

		IContainerComm Common { get; }// utility container

		IVirtualDataHandlerComm GetDataHandler( ICommContext context );

		/// <summary>
		/// Call order: Initialize, then the InitializeAnalyzer chain and GUI setup, then
		/// UpdateDataItems.
		/// </summary>
		void Initialize( ICommContext context ); // this is called BEFORE the InitializeAnalyzer chain and GuiSetup

		void InitializeAnalyzer( EditorAnalyzerViewSpec analyzer, IViewSpec parent, ICommContext context );

		void UpdateDataItems( ICommBase item, ICommContext context ); // this is called after the InitializeAnalyzer chain and GuiSetup

		void SetDefault( bool isDefault, ICommContext context );

		void KeepSynchronized( bool sync, ICommContext context );

		/// <summary>
		/// When not synching, a modified new object may be saved locally and cloned.
		/// </summary>
		bool IsSynching( ICommContext context ); // IF this isn't Synching, and it is a modified new object, permit local save and clone.

		IDocumentComm CreateAndAddNewObject( string type, Dictionary<string, string> props, List<string> copyPropertiesOver, ICommContext context );

		bool IsNewObject();
		IDocumentComm GetOriginalObject( ICommContext context );

		void SetAsNotNew();

		string GetAllTempDataPaths( ICommContext context );
		string GetAllGUIInfo( ICommContext context );
		string GetAllGUIContainerInfo( ICommContext context );

		ICommBase GetData( string path, ICommContext context );

		IViewSpec GetViewSpecForPath( string path, IViewSpec parent, bool addToParent, ICommContext context );
		IViewSpec GetCachedViewSpec( string path, ICommContext context );

		List<CBPair<string, IAtomComm>> GetAllTempData( ICommContext context );
		string GetTempDataSnapshot( ICommContext context );

		/// <summary>
		/// Returns validity paired with a message.
		/// </summary>
		CBPair<bool, string> IsValid( IViewSpec data, string destPath, ICommContext context );

		bool HasTemp( string name, ICommContext context );

		void AddToTemp( ICommBase comm, ICommContext context );// AVOID USING UNLESS ABSOLUTELY NECESSARY!!!! PREFERRED CONCEPT IS TO UPDATE A PATH DATA AND DO A REFRESH!!!

		ICommBase GetFromTemp( string name, ICommContext context );

		void AddLabel( string name, string label );

		void UpdateViewSpecForPath( string path, string selectionPath, IViewSpec spec, ICommContext context );
		void UpdateViewSpecForPath( string path, IViewSpec spec, ICommContext context );

		void UpdateContainerViewSpec( IViewSpec spec, ICommContext context );
		IViewSpec GetContainerViewSpec( string name, ICommContext context );
		
		List<string> GetKnownDataNames( ICommContext context );

		void UpdateContext( ICommContext context );

		bool GetCanHandleEvents();
		void SetCanHandleEvents( bool handleEvents );

		/// <summary>
		/// SetData reports its outcome as a status instead of throwing.
		/// </summary>
		GuiSetupDataStatus SetData( string path, object value, ICommContext context );
		GuiSetupDataStatus GetDataStatus( string path, ICommContext context );

		IDocumentComm GetFrontCopy( ICommContext context );
		IDocumentComm GetFrontDefault( ICommContext context );

		/// <summary>
		/// While an editor is frozen, refresh the cached reference to a clone of the current
		/// version; afterwards, HasReferenceChanged tells whether an update is due.
		/// </summary>
		void UpdateObjectReference( ICommContext context ); // This updates the object reference to match the newest version, which is useful in the event of a frozen editor (probably due to expansion), and is updated in the background (via GUI action), while the user edits the current version. This method will replace the underlying cached referenced object with a clone of the current version so they match.

		bool HasReferenceChanged( ICommContext context ); // lets us know if we should do an update operation after the freeze has been released

		void RemoveViewSpec( IViewSpec spec, ICommContext context );
	}
}
