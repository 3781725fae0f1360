/*
 * Declares the root document, which owns the Selections and UndoRedo containers. Selections are
 * grouped by a group name, and each group maps a string key to a list of documents. A group can be
 * read or replaced whole, or edited one document at a time. GetTree builds a state-applier tree
 * whose content is chosen by the TreeGroupings and TreeInfoTypes flags.
 */
using System;
using System.Collections.Generic;

using Welvoro;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Extensions;
using FB = FirebirdSql.Data.FirebirdClient;

namespace Welvoro.Comm.Containers
{
	public interface IRootDocumentComm : IDocumentComm
	{
		IContainerComm Selections { get; set; }

		IContainerComm UndoRedo { get; set; }

		Dictionary<string, List<IDocumentComm>> GetSelections(string group, ICommContext context);

		void SetSelections(string group, Dictionary<string, List<IDocumentComm>> sels, ICommContext context);

		void InitializeDocument(ICommContext context);

		void Undo(ICommContext context);

		void Redo(ICommContext context);

		void DocumentHasChanged(ICommContext context);

		ISelectionComm GetSelection(string name, bool extendToAlias, ICommContext context);

		bool GetIsSelected(IDocumentComm selection, string group, ICommContext context);

		void AddSelection(IDocumentComm selection, string group, bool clearAllFirst, ICommContext context);

		void RemoveSelection(IDocumentComm selection, string group, ICommContext context);

		void RemoveSelections(string group, ICommContext context);

		void RemoveSurfacePlanes(string group, ICommContext context);

		void RepairDocument(ICommContext context);

		IDocumentComm GetRoot(ICommContext context);

		void PostOpen(ICommContext context);

		void RefreshPending(ICommContext context);

		IStateApplierContainer GetTree(TreeGroupings groups, TreeInfoTypes infoType, bool polished, Dictionary<string, object> data, ICommContext context);

		IStateApplierContainer GetPolishedDataTree(ICommContext context);

		IStateApplierContainer GetPolishedSummary(ICommContext context);

		IStateApplierContainer GetPolishedTaskTree(ICommContext context);

		IGuiSpec GetNewBaseNode(Dictionary<string, object> data, IStateApplierContainer props, ICommContext context);

		IStateApplierContainer GetResourceInfo(Dictionary<string, object> data, ICommContext context);
	}

	[Flags]
	public enum TreeGroupings
	{
		/// <summary>
		/// All is zero, so HasFlag(All) always matches and OR-ing All with other members changes
		/// nothing; for example, Libraries | Documents gives 0x03.
		/// </summary>
		All = 0x00,
		Libraries = 0x01,
		Documents = 0x02,
		Packages = 0x04,
		ApplicationLibraries = 0x08,
		Messages = 0x10,
		Threads = 0x20,
		ApplicationInformation = 0x40,
		Macros = 0x80
	}

	[Flags]
	public enum TreeInfoTypes
	{
		Data =				0x01,
		Summary =			0x02,
		Tasks =				0x04,
		Verbose =			0x08,
		/// <summary>
		/// 0x010 and 0x020 are 16 and 32, each a single bit like the other members. With no zero
		/// member, default(TreeInfoTypes) has no name, and Data | Verbose gives 0x09.
		/// </summary>
		Debug =				0x010,
		Resources =			0x020
	}
}
