/*
 * Declares a versioned container with creation and modification dates, integer versions per
 * property and a read-only overall Version. Changes are reported per property and per child.
 * Children can be matched by lists of property names and values, and state can be converted from a
 * string or from a name-to-value map.
 */
using System;
using System.Collections.Generic;

using Welvoro;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Containers
{
	public interface IVersionedComm : IContainerComm
	{
		string PropertyVersions { get; }

		string VersionedPropertyNames { get; set; }

		DateTime CreationDate { get; set; }

		DateTime ModificationDate { get; set; }

		bool IsAutomaticVersioningEnabled { get; set; }

		bool HasVersion { get; }

		VersionComm Version { get; }

		int GetPropertyVersion(string name);

		Dictionary<string, CBPair<string, int>> GetChangedProperties(ICommContext context);

		List<CBPair<string, ICommBase>> GetChangedChildren(ICommContext context);

		VersionComm GetChildVersion(string name);

		void UpdateVersioningCache(ICommContext context);

		/// <summary>
		/// Names and values are passed as two lists, and this generic overload returns matches
		/// typed as T, which must be an IVersionedComm.
		/// </summary>
		List<T> GetChildrenByPropertyNamesValues<T>(List<string> byNames, List<object> byVals, bool recurse) where T : Containers.IVersionedComm;

		List<IVersionedComm> GetChildrenByPropertyNamesValues(List<string> byNames, List<object> byVals, bool recurse);

		void ConvertState(string state, IReporter reporter, ICommContext context);

		int CompareWith(IVersionedComm other, VersionComparison compType, IReporter reporter, ICommContext context);

        void ConvertState(Dictionary<string, object> stateMap, IReporter reporter, ICommContext context);
	}
}
