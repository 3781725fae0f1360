/*
 * Runs a chain of handlers one at a time and stops as soon as one marks the args as handled.
 * Before each call the args are given the handler's position and the chain length. Fire reports
 * whether any handler claimed the event, and CloseOut sends a new close-out args object down the
 * same chain.
 */
using System;

namespace Welvoro.Comm.Utils
{
    public class EventChain<T> : IEventChain<T>
        where T : IEventChainArgs
    {
        public event EventChainHandlerDlgt<T> ChainedEvent;

        #region IEventChain<T> Members

        public bool Fire(object sender, T args)
        {
            bool handled = false;
            if (ChainedEvent != null)
            {
                Delegate[] handlers = ChainedEvent.GetInvocationList();
                args.Count = handlers.Length;
                for (int i = 0; i < handlers.Length; i++)
                {
                    // Handled is tested before each call, so once handler i sets it, every handler
                    // after i is skipped.
                    if (handled) break;
                    args.Position = i;
                    handlers[i].DynamicInvoke(new object[] { sender, args });
                    handled = args.Handled;
                }
            }

            // With no subscribers the loop never runs, args.Count is left untouched, and false is
            // returned.
            return handled;
        }

        public void CloseOut(object sender)
        {
            if (ChainedEvent == null) return;
            Delegate[] handlers = ChainedEvent.GetInvocationList();
            bool handled = false;
            // The args is built with isCloseOut true, so handlers see IsUninstallNotification as
            // true.
            EventHandledArgs args = new EventHandledArgs(true);
            args.Count = handlers.Length;
            for (int i = 0; i < handlers.Length; i++)
            {
                if (handled) break;
                args.Position = i;
                handlers[i].DynamicInvoke(new object[] { sender, args });
                handled = args.Handled;
            }
        }

        #endregion
    }
}
