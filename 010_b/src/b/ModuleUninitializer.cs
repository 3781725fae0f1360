/*
 * Singleton stack of EventHandler callbacks, created by the static constructor. The private
 * constructor hooks it to both AppDomain.DomainUnload and AppDomain.ProcessExit. AddHandler pushes
 * handlers under a static lock. When either event fires, SingletonDomainUnload takes the same lock
 * and invokes every stored handler with the event's arguments. Stack enumeration runs the most
 * recently added handler first.
 */
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.ConstrainedExecution;
using System.Security;
using System.Threading;

namespace b
{
  internal class ModuleUninitializer : Stack
  {
    /// <summary>
    /// Shared by AddHandler and SingletonDomainUnload, so handlers are never added while the list
    /// is being run.
    /// </summary>
    private static object @lock;
    internal static ModuleUninitializer _ModuleUninitializer;

    [SecuritySafeCritical]
    internal void AddHandler(EventHandler handler)
    {
      bool lockTaken = false;
      RuntimeHelpers.PrepareConstrainedRegions();
      try
      {
        RuntimeHelpers.PrepareConstrainedRegions();
        // The ref lockTaken form lets the finally block release the monitor only if it was
        // actually acquired.
        Monitor.Enter(ModuleUninitializer.@lock, ref lockTaken);
        // Prepares the delegate in advance so it can run during unload inside a constrained
        // region.
        RuntimeHelpers.PrepareDelegate((Delegate) handler);
        this.Push((object) handler);
      }
      finally
      {
        if (lockTaken)
          Monitor.Exit(ModuleUninitializer.@lock);
      }
    }

    [SecurityCritical]
    static ModuleUninitializer()
    {
      ModuleUninitializer.@lock = new object();
      ModuleUninitializer._ModuleUninitializer = new ModuleUninitializer();
    }

    [SecuritySafeCritical]
    private ModuleUninitializer()
    {
      EventHandler eventHandler = new EventHandler(this.SingletonDomainUnload);
      // The same delegate is attached to both events, so either one triggers the handler run.
      AppDomain.CurrentDomain.DomainUnload += eventHandler;
      AppDomain.CurrentDomain.ProcessExit += eventHandler;
    }

    [SecurityCritical]
    [PrePrepareMethod]
    private void SingletonDomainUnload(object source, EventArgs arguments)
    {
      bool lockTaken = false;
      RuntimeHelpers.PrepareConstrainedRegions();
      try
      {
        RuntimeHelpers.PrepareConstrainedRegions();
        Monitor.Enter(ModuleUninitializer.@lock, ref lockTaken);
        IEnumerator enumerator = this.GetEnumerator();
        try
        {
          // The enumerator yields from the top of the stack, so handlers run in reverse order of
          // registration. An exception from one handler stops the rest.
          while (enumerator.MoveNext())
            ((EventHandler) enumerator.Current)(source, arguments);
        }
        finally
        {
          if (enumerator is IDisposable disposable)
            disposable.Dispose();
        }
      }
      finally
      {
        if (lockTaken)
          Monitor.Exit(ModuleUninitializer.@lock);
      }
    }
  }
}
