/*
 * Declares the core document contract. It covers display naming and summaries, selection, sync and
 * field metadata held as strings, and XPath and path-based child lookup. It also has hooks around
 * library insert, delete and catalog add, editing and copy support, and builders for the browse,
 * task and summary trees.
 */
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml.XPath;

namespace Welvoro.Comm.Containers
{
	public interface IDocumentComm : IGuidComm, IVersionedComm, IContainerComm, ICommBase, ICloneable, IEnumerable<ICommBase>, IEnumerable, IFileConnect
	{
		/// <summary>
		/// AllState is read-only; the other state members can be set.
		/// </summary>
		string AllState { get; }

		DocumentStateTypes DocumentState { set; get; }

		EditorHandlingHintType EditorHandlingHint { set; get; }

		string SelectionGroups { set; get; }

		bool IsSelected { get; set; }

		bool CanBeSelectedIndividually { set; get; }

		bool SelectChildrenOnSelect { set; get; }

		bool IsArchivalItem { set; get; }

		/// <summary>
		/// DisplayName, DisplayNameFormat and DisplayNameData are separate strings that
		/// UpdateDisplayName, given a context, refreshes from.
		/// </summary>
		string DisplayName { get; set; }

		string DisplayNameFormat { get; set; }

		string DisplayNameData { get; set; }

		string NamingStringFormat { set; get; }

		bool NamingStartAtZero { set; get; }

		/// <summary>
		/// Each template pairs with a "last" value and an Update call, which are used for the short
		/// and the summary info.
		/// </summary>
		string DisplayShortInfoTemplate { set; get; }

		string DisplayLastShortInfo { set; get; }

		string DisplaySummaryInfoTemplate { get; set; }

		string DisplayLastSummaryInfo { get; set; }

		string EditorPropertiesHint { get; set; }

		/// <summary>
		/// The sync settings are plain strings, applied through UpdateInSync and UpdateOutSync.
		/// </summary>
		string InSyncPaths { get; set; }

		string InSyncProperties { get; set; }

		string OutSyncPaths { get; set; }

		string OutSyncProperties { get; set; }

		/// <summary>
		/// The field and browsable lists are stored as strings; GetProperListableFieldNames returns
		/// the listable fields as a List of string.
		/// </summary>
		string ListableFields { get; set; }

		string FilterFields { get; set; }

		string WhereByFields { get; set; }

		string WhereByColumnFields { get; set; }

		string BrowsableProperties { get; set; }

		string BrowsablePropertyDisplayNames { get; set; }

		string BrowsableChildren { get; set; }

		string BrowsableChildrenDisplayNames { get; set; }

		string PropertyGroupData { get; set; }

		/// <summary>
		/// The enable flag and the increment count are set independently.
		/// </summary>
		bool EnableSaveIncrement { get; set; }

		int SaveIncrement { get; set; }

		void UpdateDisplayShortInfo(ICommContext context);

		void UpdateDisplaySummaryInfo(ICommContext context);

		void UpdateDisplayName(ICommContext context);

		void PostChanges(ICommContext context);

		/// <summary>
		/// Receives the RLSnapShot named next together with the context.
		/// </summary>
		void PostUndo(RLSnapShot next, ICommContext context);

		/// <summary>
		/// The recurse flag decides whether children are detached as well.
		/// </summary>
		void DetachObject(bool recurse, ICommContext context);

		List<string> GetPropertiesByGroup(string group, ICommContext context);

		void AddPropertyToGroup(string property, string group, ICommContext context);

		void UpdateInSync(ICommContext context);

		void UpdateOutSync(ICommContext context);

		List<string> GetProperListableFieldNames();

		List<FieldInfoPacket> GetValidDBFields(ICommContext context);

		/// <summary>
		/// RunXPath returns an untyped object; the AsString and AsStringList forms return typed
		/// results.
		/// </summary>
		object RunXPath(string xpath);

		string RunXPathAsString(string xpath);

		List<string> RunXPathAsStringList(string xpath);

		ICommBase GetChildByPath(string xpath);

		List<ICommBase> GetChildrenByPath(string xpath);

		List<ICommBase> Search(string path);

		List<ICommBase> PathSearch(string path);

		/// <summary>
		/// Children can be reached by an array of names or an array of indices, one entry per
		/// level.
		/// </summary>
		ICommBase GetChildByNamePath(string[] namePath);

		ICommBase GetChildByIndexPath(int[] indexPath);

		List<ISelectionComm> GetSelectionReferences(ICommContext context);

		List<IDocumentComm> GetSelectableChildren(ICommContext context);

		bool DepthSearch(SearchPacket search);

		IStateApplierContainer GetBrowsableTree(ICommContext context);

		IStateApplierContainer GetTasksTree(ICommContext context);

		IStateApplierContainer GetSummary(ICommContext context);

		/// <summary>
		/// These hooks come in pre/post pairs around library insert and delete; the catalog pair
		/// also receives the ILibraryTableComm.
		/// </summary>
		void PreInsertItemIntoLibrary(ICommContext context);

		void PostInsertItemIntoLibrary(ICommContext context);

		void PreDeleteLibraryItem(ICommContext context);

		void PostDeleteLibraryItem(ICommContext context);

		void PreAddToLibraryCatalog(ILibraryTableComm catalog, ICommContext context);

		void PostAddToLibraryCatalog(ILibraryTableComm catalog, ICommContext context);

		/// <summary>
		/// Each triplet carries two strings and the ICommBase they refer to.
		/// </summary>
		List<CBTriplet<string, string, ICommBase>> GetBrowsableChildren(ICommContext context);

		List<CBTriplet<string, string, ICommBase>> GetBrowsableProperties(ICommContext context);

		/// <summary>
		/// Changed children come back as a list, while changed properties come back as a
		/// string-to-string dictionary.
		/// </summary>
		List<string> GetChangedBrowsableChildren(ICommContext context);

		Dictionary<string, string> GetChangedBrowsableProperties(ICommContext context);

		void InitializeAsCopy(IContainerComm orig, IContainerComm infoRec, ICommContext context);

		void UpdateFromEditor(IDocumentComm copy, IDocumentComm editor, ICommContext context);

		void Save(string filePath);

		void OpenAndAddFileObject(string filePath);

		/// <summary>
		/// Fills a list the caller supplies by ref instead of returning one; recurse controls
		/// descent into children.
		/// </summary>
		void GetChildDocuments<T>(ref List<T> list, bool recurse) where T : IDocumentComm;

		/// <summary>
		/// The IStateApplierTestRoot argument is passed as compare and supplies the test for
		/// selecting items.
		/// </summary>
		List<T> GetItems<T>(IStateApplierTestRoot compare, bool recurse, ICommContext context) where T : IDocumentComm;

		List<CBPair<string, object>> GetPropertiesByCategory(TreeGroupings group, TreeInfoTypes preferredInfoType, ICommContext context);

		List<CBPair<string, string>> GetParentSortPath(TreeGroupings group, TreeInfoTypes preferredInfoType, ICommContext context);
	}
}
