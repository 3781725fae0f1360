/*
 * Defines the HideSelectedObjects command with DataPath as its data argument name.
 */
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Graphics.Commands
{
    public class HideSelectedObjectCommand : ModelCommand
    {
        public HideSelectedObjectCommand()
        {
            CommandKey = "HideSelectedObjects";
            m_dataArgPropertyNames = "DataPath";
        }

        /// <summary>
        /// Overrides the public Run rather than run, so this body replaces the base Run entirely
        /// and only raises the event.
        /// </summary>
        public override void Run(ICommBase sender, CommandEventArgs args)
        {
            RaiseEvent(sender, args.Context);
        }
    }
}
