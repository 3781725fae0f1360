/*
 * Supplies the enums for orientation, presentation-spec state, change kind and scroll direction.
 * It also describes a presentation node: a GUI spec that records its latest change kind and state,
 * a sorting action, last-changed time, revision number, linked nodes and a bound data item.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;

#pragma warning disable 1591

namespace Welvoro.Comm.Specs
{
	public enum OrientationTypes
	{
		None,
		Vertical,
		Horizontal,
	}

	public enum PresentationSpecStateType
	{
		Unknown,				// Unknown
		Active,					// Fully initialized
		Initializing,			// Currently initializing spec
		Building,				// Currently building spec
		Updating,				// Currently updating spec
		Closing,				// Currently closing out spec
		Disabled,				// Enabled flag forced off
	}

	public enum PresentationSpecChangeType
	{
		Unknown,
		LocalAddChild,
		LocalRemoveChild,
		LocalMoveChild,
		LocalPropertyChanged,
		ChildAddChild,
		ChildRemoveChild,
		ChildMoveChild,
		ChildPropertyChanged,
	}

	public enum ScrollTypes
	{
		None,
		Vertical,
		Horizontal,
		Both
	}

	public interface IPresentationNodeSpec : IGuiSpec, IObjectItemInfoHandler
	{
		PresentationSpecChangeType PresentationSpecChange { get; set; }
		PresentationSpecStateType PresentationSpecState { get; set; }
		string SortingAction { get; set; }
		DateTime LastChanged { get; set; }
		int RevisionNumber { get; set; }

		/// <summary>
		/// Dependents and Progenitor are both typed as presentation nodes, so one node can point to
		/// many others and to one other. The interface does not keep the two sides in step.
		/// </summary>
		List<IPresentationNodeSpec> Dependents { get; set; }
		IPresentationNodeSpec Progenitor { get; set; }
		IObjectItemInfo DataItem { get; set; }
	}

}
