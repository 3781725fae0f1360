/*
 * Configures a text view spec to use a text box with a button, 30 units tall, and reroutes one
 * command. A 'Checked' command sent by this spec itself activates the spec, with false as the
 * second argument, when its control proxy implements IValue.
 */
using System.Collections.Concurrent;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui.Extensions;
using static System.Net.Mime.MediaTypeNames;
using Welvoro.Comm.Gui.ViewSpecGroups;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class TextBoxAndButtonViewSpec : StringViewSpec
    {       
        public TextBoxAndButtonViewSpec()
        {
            m_type = ControlTypes.TextBoxAndButton;
            Height = 30;
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // Both conditions must hold. A 'Checked' from another sender, or any other command,
            // goes to the base handler. A self-sent 'Checked' whose proxy is not an IValue does
            // nothing.
            if (args.CommandName == "Checked" && sender == this)
            {
                if (ControlProxy is IValue)
                {
                    Activate(args.Context, false);                   
                }
            }
            else
            {
                base.HandleCommandEvent(sender, args);
            }
        }
    }
}
