/*
 * Declares identity and reference handling for GUID-identified objects. It covers the GUID and
 * read-only parent GUID, reference and editing IDs, and inheritance and override tracking. It also
 * covers duplication as references, inherited copies or editing copies, version comparison with a
 * reporter, reference updates, debug output and cache-key building.
 */
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using System;
using System.Collections;
using System.Collections.Generic;

namespace Welvoro.Comm.Containers
{
	public interface IGuidComm : IVersionedComm, IContainerComm, ICommBase, ICloneable, IEnumerable<ICommBase>, IEnumerable, IFileConnect
	{
		string GUID { get; set; }

		bool AcceptAllPropertyChanges { get; set; }

		bool IsReference { get; set; }

		bool IsInheriting { get; set; }

		bool IsEditing { get; set; }

		bool IsEditingReference { get; set; }

		bool AutoOverwrite { get; set; }

		bool CanAddToLibrary { get; set; }

		string LooselyBasedOnReferenceId { get; set; }

		string ReferenceId { get; set; }

		string EditingId { get; set; }

		string SnapshotReferenceId { get; set; }

		string CacheFields { get; set; }

		/// <summary>
		/// ParentGUID is read-only, unlike the settable GUID.
		/// </summary>
		string ParentGUID { get; }

		string TableName { get; set; }

		bool Locked { get; set; }

		string SmallIconResource { get; set; }

		string NonDatabaseFields { get; set; }

		VersionComm ReferenceVersion { get; }

		/// <summary>
		/// Overrides are kept as three parallel strings of properties, original values and
		/// revisions; AddOverriddenProperty takes a name and a value.
		/// </summary>
		string OverriddenProperties { get; set; }

		string OverriddenOriginalValues { get; set; }

		string OverriddenOriginalRevisions { get; set; }

		List<string> GetFieldNames();

		string GetCode(string language, bool createNew, string linePrefix, bool recurse);

		string GetGuidPath();

		IGuidComm GetReferenceComm(ICommContext context);

		bool IsEditingDuplicate(ICommContext context);

		IGuidComm DuplicateAsInherited(string name, IContainerComm parent, IContainerComm infoRec, bool includeChildren, IReporter reporter, ICommContext context);

		/// <summary>
		/// The V1 form takes no parent or infoRec, unlike DuplicateAsInherited above.
		/// </summary>
		IGuidComm DuplicateAsInheritedV1(string name, bool includeChildren, IReporter reporter, ICommContext context);

		IGuidComm DuplicateAsReference(string name, IContainerComm parent, IContainerComm infoRec, bool makeChildrenReferences, IReporter reporter, ICommContext context);

		IGuidComm DuplicateForEditing(IContainerComm parent, IContainerComm infoRec, IReporter reporter, ICommContext context);

		void MakeChildGuidsAsReferences();

		/// <summary>
		/// Returns an int comparison; useReferenceVersion and compType select what is compared.
		/// </summary>
		int CompareWith(IGuidComm other, bool useReferenceVersion, VersionComparison compType, IReporter reporter, ICommContext context);

		void UpdateReference(ICommContext context);

		/// <summary>
		/// The overload taking a copy and infoRec updates the reference from an edited copy; the
		/// other needs only the context.
		/// </summary>
		void UpdateReference(IGuidComm copy, IContainerComm infoRec, ICommContext context);

		void UpdateModificationDate();

		void AddOverriddenProperty(string name, string value, ICommContext context);

		/// <summary>
		/// The overloads drop the level and then the context, down to the message alone.
		/// </summary>
		void DebugOut(string value, int level, ICommContext context);

		void DebugOut(string value, ICommContext context);

		void DebugOut(string value);

		List<CBPair<string, string>> GetCachePivot(ICommContext context);

		string GetCacheKey(ICommContext context);

		/// <summary>
		/// This overload adds extra field names to the key on top of the context.
		/// </summary>
		string GetCacheKey(List<string> extraFields, ICommContext context);

		List<IGuidComm> ResolveReferences(ICommContext context);

		bool HasUpdatesPending(ICommContext context);
	}
}
