/*
 * Provides a vertical search panel: a text input above a result table, both tied to this spec
 * through their BuddyId. When the input reports a value change, this spec fires a "MainSearch"
 * command event whose arguments carry the input's GUID and current value. buildSpec must run
 * before a search is fired, because the input field is created there.
 */
using System.Collections.Generic;

using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Specs;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Specs
{
    public class CoolSimSearchViewSpec : VerticalLayoutViewSpec
    {
        SearchViewSpec m_searchViewSpec;

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            if (args.CommandName == "ValueChanged")
            {
                // Only a SearchViewSpec whose BuddyId is this spec's GUID starts a search, so
                // value changes from other controls do not trigger one.
                if (sender is SearchViewSpec && ((SearchViewSpec)sender).BuddyId == GUID)
                {
                    FireMainSearchStarted(true);
                }
            }
        }

        protected override void buildSpec(ICommContext context)
        {
            base.buildSpec(context);
            // SearchBar
            m_searchViewSpec = new SearchViewSpec { Name = "Search Input", Height = 35, BuddyId = GUID, ShowLabel = false }; // the text box
            Add(m_searchViewSpec);
            // Result Table
            var tableLayout = new TableViewSpec { Name = "Search Table", BuddyId = GUID };
            Add(tableLayout);
        }

        public virtual void FireMainSearchStarted(bool fireEvent)
        {
            var arguments = new Dictionary<string, object>
            {
                { "SearchInput", m_searchViewSpec.GUID },
                { "SearchString", m_searchViewSpec.ProxyValue }
            };

            // The event is addressed to a target built for "MainSearch" from the current context.
            // fireEvent is passed through to FireEvent unchanged.
            string target = buildTarget("MainSearch", CurrentContext);
            CommandEventArgs args = new CommandEventArgs("MainSearch", target, CurrentContext, arguments);
            // There is no SearchViewComm between the root View Spec and the Table View,
            // therefore this Spec fires the Event.
            FireEvent(args, fireEvent);
        }
    }
}
