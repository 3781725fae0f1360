/*
 * Declares a document that holds child documents. Its members set rules for naming children, for
 * showing the container in the browser tree, and for merging.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using System;
using System.Collections;
using System.Collections.Generic;

namespace Welvoro.Comm.Containers
{
	public interface IContainerOfDocuments : IDocumentComm, IGuidComm, IVersionedComm, IContainerComm, ICommBase, ICloneable, IEnumerable<ICommBase>, IEnumerable, IFileConnect
	{
		/// <summary>
		/// The minimum and maximum are separate settable ints, and nothing in the contract ties one
		/// to the other.
		/// </summary>
		int MinimumChildNameLength { get; set; }

		int MaximumChildNameLength { get; set; }

		bool HideFromBrowserTree { get; set; }

		string BrowserGrouping { get; set; }

		string ChildrenNamingExpression { get; set; }

		string ChildrenNamingStringFormat { get; set; }

		/// <summary>
		/// The expression and format strings sit beside this separate on/off flag.
		/// </summary>
		bool UseChildrenNamingExpression { get; set; }

		string BrowserGroupingDisplay { get; set; }

		string DocumentTypes { get; set; }

		/// <summary>
		/// These four independent flags control merging: whether names are ignored, whether names
		/// are compared without case, and whether unmatched or all children are removed.
		/// </summary>
		bool IgnoreNamesDuringMerge { get; set; }

		bool IgnoreCaseForNamesDuringMerge { get; set; }

		bool RemoveUnmatchedDuringMerge { get; set; }

		bool RemoveAllChildrenDuringMerge { get; set; }

		/// <summary>
		/// The generic overload limits renaming to children of type T, which must be an
		/// IDocumentComm.
		/// </summary>
		void AutomaticallyRenameAll<T>(string name) where T : IDocumentComm;

		void AutomaticallyRenameAll(string name);

		Type GetGroupType();

		string GetChildIndexAsString(int index);

		string GetFormattedChildName(string name, int index, ICommContext context);

		/// <summary>
		/// Returns the base name and hands back the numeric part through the out parameter.
		/// </summary>
		string GetBaseChildName(string name, out int numberPart, ICommContext context);

		void InitializeContainer(ICommContext context);
	}
}
