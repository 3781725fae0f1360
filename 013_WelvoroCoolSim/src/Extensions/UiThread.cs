using System;
using System.Threading;
using System.Windows.Threading;

namespace Welvoro.CoolSim.Extensions
{
    /// <summary>
    /// Hands a worker-thread result to the UI thread. Mono's Dispatcher lacks
    /// BeginInvoke(Delegate, object[]) and its Windows Forms loop never runs the Dispatcher's
    /// queue, so the UI thread's synchronization context carries it when there is one.
    /// </summary>
    public static class UiThread
    {
        public static void Post(SynchronizationContext uiContext, Dispatcher dispatcher, Delegate handler, object[] args)
        {
            if (uiContext != null)
                uiContext.Post(delegate { handler.DynamicInvoke(args); }, null);
            else
                dispatcher.BeginInvoke(handler, args);
        }
    }
}
