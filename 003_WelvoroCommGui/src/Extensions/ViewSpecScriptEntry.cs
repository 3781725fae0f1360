/*
 * Provides a base script entry implementing IBasicCommandHandler whose members do nothing, so
 * derived entries override only the hooks they need.
 */
using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.Extensions
{
    /// <summary>
    /// Defines the common entry point for the view specs
    /// </summary>
    public class ViewSpecScriptEntry : ScriptEntry, IBasicCommandHandler
    {
        public int EventHandlingDepth { get; set; }


        public virtual string GetEventsToObserve(ICommContext context)
        {
            return "";
        }

        public virtual void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
        }

        /// <summary>
        /// Not virtual, so derived entries cannot replace this empty body; HandleCommandEvent is
        /// the override point.
        /// </summary>
        public void RaiseEvent(ICommBase sender, CommandEventArgs args)
        {
        }
    }
}
