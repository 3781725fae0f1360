/*
 * For the selected row of a list of string atom lists, builds or refreshes one input view per atom
 * in that row, matching existing inputs by atom name. It also swallows the Insert button command
 * from its own buddy button instead of passing it to the base list manager.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class MultiListManagerViewSpec : ListManagerViewSpec<ListsAtomListComm<AtomList<StringComm, string>, StringComm, string>, AtomList<StringComm, string>>
    {
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // The event is dropped only when it is a "Pressed" command from a ButtonViewSpec named
            // "Insert" whose BuddyId is this view's GUID; every other event goes to the base
            // handler.
            if (
                    !(sender is ButtonViewSpec) ||
                    ((ButtonViewSpec)sender).BuddyId != this.GUID ||
                    args.CommandName != "Pressed" ||
                    sender.Name != "Insert"
                )
                base.HandleCommandEvent(sender, args);
        }
        protected override void refreshInputs(Gui.Interfaces.IViewSpec parent, int index, ICommContext context)
        {
            // A negative index means no row is selected, so the input panel is hidden.
            if (index < 0)
            {
                parent.Visible = false;
                return;
            }
            parent.Visible = true;
            List<Gui.Interfaces.IViewSpec> existingChildren = parent.GetCommChildren<Gui.Interfaces.IViewSpec>(false);
            Dictionary<string,Gui.Interfaces.IViewSpec> existingNames = new Dictionary<string, Gui.Interfaces.IViewSpec>();
            foreach (ICommBase item in existingChildren)
            {
                // Grid cells are left out so that only input views are matched by atom name.
                if (!(item is GridCellViewSpec))
                    existingNames[item.Name] = (Gui.Interfaces.IViewSpec)item;
            }
            GetData(context);
            ListsAtomListComm<AtomList<StringComm, string>, StringComm, string> lists = GetListData(context);
            // If the index is past the last row, nothing is built or refreshed, but the panel
            // stays visible.
            if (lists == null || lists.Count <= index)
                return;
            var rowAtomList = lists.List[index];
            // Labels start at display name 1, and the counter advances only when a new view is
            // created.
            int i = 1;
            foreach (ICommBase item in rowAtomList)
            {
                if (!existingNames.ContainsKey(item.Name))
                {
                    var viewSpec = parent.AddChildViewSpec(item, false);
                    viewSpec.BuddyId = GUID;
                    viewSpec.Height = 30;
                    viewSpec.Label = m_colFieldsDisplayNames[i++];
                    viewSpec.RedoAll(context, true);
                }
                else
                {
                    var viewSpec = existingNames[item.Name];
                    // Rebinding an existing view to this row's atom path lets the same input
                    // controls be reused across rows.
                    viewSpec.DataPath = new GuidPath(item).GetPathFromLastGuid();
                    viewSpec.RefreshValues(context, true);
                }
            }
        }
    }
}
