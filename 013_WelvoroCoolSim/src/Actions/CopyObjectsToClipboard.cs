using System;
using System.Collections.Generic;
using System.Linq;

using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;
using Microsoft.VisualBasic;
using System.Windows.Forms;
using Form = System.Windows.Forms.Form;


namespace Welvoro.CoolSim.Actions
{
    // ----------------------------------------------------------------------------------------
    //   CopyObjectsToClipboard
    // ----------------------------------------------------------------------------------------
    // Copies the ids of the selected objects, or of the groups holding them, to the clipboard.
    // --------------------------------------------------
    //   CopyObjectsToClipboard
    // --------------------------------------------------
    public class CopyObjectsToClipboard : ActionGuiCommand
    {
        // Constructor
        public CopyObjectsToClipboard()
        {
            m_commandKey = "CopyObjectsToClipboard";
        }
        public override bool IsMatch(CommandEventArgs args)
        {
            // Match the command name
            if (args.CommandName == "CopyObjectsToClipboard")
                return true;
            // No Match
            return false;
        }
        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            // The document is taken from the session's context, not directly from args.Context.
            var document = args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
            var result = new List<string>();
            var selections = document.GetSelections("Graphics", args.Context);
            // Expects at least one GeometryGroupContainer child; with none, indexing [0] throws.
            var groups = (GeometryGroupContainer)document.GetCommChildrenByType("GeometryGroupContainer", true)[0];
            foreach (var key in selections.Keys)
            {
                foreach (IDocumentComm item in selections[key])
                {
                    GeometryGroup parentGroup = null;
                    // The first group containing the item wins, so an item in several groups is
                    // copied as that group only.
                    foreach (GeometryGroup group in groups)
                    {
                        //Filter results based on if the item id is a member of the group
                        if (group.ContainsItem(item.GUID))
                        {
                            //If it is a member of the group, then select it out, and breakout
                            parentGroup = group;
                            break;
                        }
                    }
                    //If the item was a member of a group, add the group ids to the selections
                    if (parentGroup != null)
                    {
                        // Several selected items from one group add the group id only once.
                        if (result.Contains(parentGroup.GUID) == false)
                            result.Add(parentGroup.GUID);
                        continue;
                    }

                    //If the item was not a member of a group add it to the results list and continue
                    result.Add(item.GUID);
                }
            }

            // The clipboard is left untouched when nothing was collected. Example: items A and B
            // in group G, plus C ungrouped, give "G,C" assuming the join uses commas.
            if(result.Count > 0)
                Clipboard.SetText(StringUtilities.JoinByComma(result),TextDataFormat.Text);

        }
    }
}
