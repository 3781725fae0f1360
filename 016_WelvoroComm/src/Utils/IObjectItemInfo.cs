 using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.IO;

using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;					// for logger
using Welvoro.Comm.Context;


#pragma warning disable 1591

namespace Welvoro.Comm.Utils
{
	/// <summary>
	/// Serializable tree node; Children and Count describe the same list.
	/// </summary>
	public interface IObjectItemInfo : IEnumerable<IObjectItemInfo>, ISerializable
	{
		// Status
		ObjectItemStatusType ObjectItemStatus { get; set; }

		// Identifier, Path, (Base=0,Custom), (Sub based on Path), Image, Label, Description
		string ItemKey { get; set; }										// Container Name, Table, Plan, Etc.
		/// <summary>
		/// ItemPath is the node's place in the hierarchy; InvalidateObjectItemInfoNode finds nodes
		/// by this path.
		/// </summary>
		string ItemPath { get; set; }										// Hierarchical path
		string ItemSummary { get; set; }
		int ItemImage { get; set; }
		string ItemLabel { get; set; }
		string ItemDescription { get; set; }

		// Children
		int Count { get; }
		List<IObjectItemInfo> Children { get; set; }

		// Expirey
		TimeSpan Lifetime { get; set; }
		/// <summary>
		/// Updates keeps past update times and is read-only; append to the list rather than replace
		/// it.
		/// </summary>
		List<DateTime> Updates { get; }										// Historical record of updates

		// Comparison
		int Priority { get; set; }

		// Expansion
		bool IsSelectable { get; set; }

		// Versioning
		int MajorVersion { get; set; }
		/// <summary>
		/// MajorVersion, MinorVersion and SubMinorVersion can be set together through SetVersion.
		/// </summary>
		int MinorVersion { get; set; }
		int SubMinorVersion { get; set; }
		void SetVersion(int major, int minor, int subminor);								// shortcut because common to use version

		/// <summary>
		/// Object Properties + Object Properties container
		/// </summary>
		SerializableDictionary<int, object> ItemProperties { get; set; }

		// Property Helper Methods
		T GetObjectProperty<T>(ObjectProperty property);
		/// <summary>
		/// The int overloads accept Custom and values outside the ObjectProperty enum; both
		/// overloads use the same ItemProperties keys.
		/// </summary>
		T GetObjectProperty<T>(int property);
		/// <summary>
		/// Values are stored as object, so the type asked of GetObjectProperty must match the type
		/// stored.
		/// </summary>
		void SetProperty(int property, object val);
		void SetProperty(ObjectProperty property, object val);

		// Children
		void RecursivelyAddAllChildren(ICommContext context);				// Build all children in tree
	}

	/// <summary>
	/// Gives a consumer access to the whole info tree: build it, refresh it, or invalidate one node
	/// by path.
	/// </summary>
	public interface IObjectItemInfoUser
	{
		IObjectItemInfo GetObjectItemInfo();
		void SetObjectItemInfo(IObjectItemInfo info);
		void BuildObjectItemInfoTree();
		void RefreshObjectItemInfoTree();
		void InvalidateObjectItemInfoNode(string path);
	}
}
