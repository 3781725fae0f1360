/*
 * Declares a selection with a data path, an alias target, current and last states, and lookup of
 * related selections.
 */
using System.Collections.Generic;

using Welvoro;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Containers
{
	public interface ISelectionComm : IDocumentComm
	{
		string DataPath { get; set; }
		
		string AliasFor { get; set; }

		SelectionState CurrentSelectionState {get; set;}

		SelectionState LastSelectionState {get;}

		bool PropagateSelectedState { get; set; }

		ISelectionComm GetOtherIfAlias(ICommContext context);

		List<ISelectionComm> GetGroups(ICommContext context);
    }

    public enum SelectionState
    {
        /// <summary>
        /// Each plain state has a Sealed twin three positions later; for example, Selected is 1 and
        /// SelectedSealed is 4.
        /// </summary>
        Unknown,
        Selected,
        Deselected,
        UnknownSealed,
        SelectedSealed,
        DeselectedSealed
    }
}
