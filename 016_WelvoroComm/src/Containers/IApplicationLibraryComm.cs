/*
 * Declares a library of GUID-identified items that the application holds, with collection-size and
 * item limits, a GUID membership test, save and load of its items, shutdown, and archive settings.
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
	public interface IApplicationLibraryComm : IGuidComm, IVersionedComm, IContainerComm, ICommBase, ICloneable, IEnumerable<ICommBase>, IEnumerable, IFileConnect
	{
		int CollectionSize { get; set; }

		int MaximumItems { get; set; }

		bool HasItem(string guid);

		void SaveItems(ICommContext context);

		void LoadItems(ICommContext context);

		void CloseDown(ICommContext context);

		/// <summary>
		/// The archive duration is a long tick count, kept apart from the IsArchive flag.
		/// </summary>
		long ArchiveInTicks { get; set; }

		bool IsArchive { get; set; }
	}
}
