/*
 * A list manager for PairComm items that adds a midpoint insert. When its own Insert button is
 * pressed, it places a new pair halfway between the selected pair and the one after it, then
 * selects the new pair. All other command events go to the base list manager.
 */
using System.Drawing.Design;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class PairListManagerViewSpec : ListManagerViewSpec<PairCommListComm, PairComm>
    {
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // Only a "Pressed" command from a ButtonViewSpec named "Insert" whose BuddyId is this
            // spec's GUID is handled here.
            if (sender is ButtonViewSpec && ((ButtonViewSpec) sender).BuddyId == GUID &&
                args.CommandName == "Pressed" && sender.Name == "Insert")
            {
                var data = GetListData(args.Context);

                // m_selMap turns the selected id into the pair's index in the list, and the new
                // pair is placed right after that index.
                int id = m_selMap[SelectedId];

                int next = id + 1;

                // The neighbour wraps around to index 0 at the end. Inserting after the last pair
                // therefore uses the midpoint between the last and the first.
                if (next == data.RawList.Count)
                    next = 0;

                double x1 = ((PairComm)data[id]).X.Value;
                double x2 = ((PairComm)data[next]).X.Value;

                double y1 = ((PairComm)data[id]).Y.Value;
                double y2 = ((PairComm)data[next]).Y.Value;

                // For example, pairs (0, 0) and (2, 4) give the new pair (1, 2).
                double x   = (x1 + x2)/2;
                double y   = (y1 + y2)/2;

                // The new pair starts as a duplicate of the selected one, so it keeps that pair's
                // other settings, and only X and Y are overwritten.
                PairComm m = (PairComm)((PairComm)data[id]).Duplicate(data[id].Name);

                m.X.Value = x;
                m.Y.Value = y;

                data.Insert(data[id].Name, id + 1, m);
                
                // The new pair's Name becomes the selection in both the line items and this spec
                // before the refresh, so the refreshed view highlights it.
                string guid = m_lineItems.SelectedId = m.Name;

                SelectedId = guid;

                RefreshValues(args.Context, true);

                FireValueChanged(true);

                return;
            }

            base.HandleCommandEvent(sender, args);
        }

        /// <summary>
        /// An empty string leaves ColumnFieldsDisplayNames unchanged; any other value, null
        /// included, is assigned.
        /// </summary>
        public void SetColumnFieldsDisplayNames(string col,  Welvoro.Comm.Context.ICommContext context)
        {
            if (col != "")
                 ColumnFieldsDisplayNames = col;

        }


    }
}
