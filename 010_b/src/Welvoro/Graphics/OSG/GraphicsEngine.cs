/*
 * Wraps a native scene engine held through a pointer, passing selection, deletion, visibility,
 * grouping and alignment requests to Module1 calls and raising .NET events after they return.
 * Select, Deselect, ToggleSelect, DeselectAll and DeleteSelected raise their events only when the
 * native call returns true. The show, hide, group, align and close-gaps methods raise SceneChanged
 * whatever the call returns, and FinishScene raises NewScene. A stack of parent ids decides where
 * CreateObject places new objects, with an empty string at its base meaning no parent. When
 * ThreadSafe is true, callers can bracket work with AcquireLock and ReleaseLock, and Dispose
 * releases the native engine once.
 */
using Welvoro.Graphics.Interfaces;
using System;
using System.Collections;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;
using System.Threading;

namespace Welvoro.Graphics.OSG
{
  public partial class GraphicsEngine : IGraphicsEngineWithEvents, IDisposable
  {
    /// <summary>
    /// Backing delegates for the public events below. Each add and remove accessor replaces them
    /// with Delegate.Combine or Delegate.Remove.
    /// </summary>
    private GraphicsEventHandler mObjectSelected;
    private GraphicsEventHandler mObjectDeselected;
    private GraphicsEventHandler mObjectDeleted;
    private SceneChangeEventHandler mSceneChanged;
    private SceneChangeEventHandler mNewScene;
    private GraphicsEventHandler mObjectTransformed;
    /// <summary>
    /// Taken by AcquireLock and given back by ReleaseLock, and used only while ThreadSafe is true.
    /// </summary>
    protected Mutex mEngineMutex;
    /// <summary>
    /// Native engine owned by this instance. It is set in the constructor and set back to null by
    /// ReleaseEngine, so a null value means it was never created or was already released.
    /// </summary>
    protected unsafe GraphicsEngineOSG* mEngine;
    protected bool mThreadSafe;
    /// <summary>
    /// Set by AcquireLock and cleared by ReleaseLock. It stays false whenever ThreadSafe is false,
    /// because both methods return before touching it.
    /// </summary>
    protected bool mLocked;
    /// <summary>
    /// Holds string ids of the parents for new objects, with the most recent parent on top.
    /// ClearParentStack always leaves string.Empty at the bottom as the no-parent marker.
    /// </summary>
    protected Stack mParentStack;

    public unsafe GraphicsEngine()
    {
      this.mEngineMutex = new Mutex();
      // The same 136 value given to Module1.@new here is given back to Module1.delete in the catch
      // below and in ReleaseEngine.
      GraphicsEngineOSG* graphicsEngineOsgPtr = (GraphicsEngineOSG*) Module1.@new(136UL);
      try
      {
        // A null allocation leaves mEngine null without calling Module1.asc. If Module1.asc
        // throws, the memory is freed before the exception is rethrown, so nothing leaks from a
        // failed construction.
        this.mEngine = graphicsEngineOsgPtr != null ? Module1.asc(graphicsEngineOsgPtr) : (GraphicsEngineOSG*) 0;
      }
      catch
      {
        Module1.delete((void*) graphicsEngineOsgPtr, 136UL);
        throw;
      }
      this.mThreadSafe = true;
      this.mLocked = false;
      this.mParentStack = new Stack();
      // Seeds the stack with the empty root entry, which CreateObject needs before its first Peek.
      this.ClearParentStack();
      // Keeps this instance reachable until construction and its native work have finished.
      GC.KeepAlive((object) this);
    }

    private unsafe void ReleaseEngine()
    {
      GraphicsEngineOSG* mEngine = this.mEngine;
      // The null check makes repeated calls harmless, so both Dispose paths may reach this safely.
      if ((IntPtr) mEngine != IntPtr.Zero)
      {
        // Module1.asf gets the pointer before the memory is deleted. Reversing the two calls would
        // hand it freed memory.
        Module1.asf(mEngine);
        Module1.delete((void*) mEngine, 136UL);
        // Clearing the field is what turns a second release into a no-op.
        this.mEngine = (GraphicsEngineOSG*) 0;
      }
      GC.KeepAlive((object) this);
    }

    public virtual event GraphicsEventHandler ObjectSelected
    {
      // Synchronized locks on this instance for each add and remove. Concurrent subscriptions
      // therefore cannot overwrite each other's Combine or Remove result. The same holds for every
      // event below.
      [MethodImpl(MethodImplOptions.Synchronized)]
      add
      {
        this.mObjectSelected = (GraphicsEventHandler) Delegate.Combine((Delegate) this.mObjectSelected, (Delegate) value);
      }
      [MethodImpl(MethodImplOptions.Synchronized)]
      remove
      {
        this.mObjectSelected = (GraphicsEventHandler) Delegate.Remove((Delegate) this.mObjectSelected, (Delegate) value);
      }
    }

    [SpecialName]
    protected virtual void raise_ObjectSelected(string value0)
    {
      // The null-conditional call means raising with no subscribers does nothing.
      this.mObjectSelected?.Invoke(value0);
    }

    public virtual event GraphicsEventHandler ObjectDeselected
    {
      [MethodImpl(MethodImplOptions.Synchronized)]
      add
      {
        this.mObjectDeselected = (GraphicsEventHandler) Delegate.Combine((Delegate) this.mObjectDeselected, (Delegate) value);
      }
      [MethodImpl(MethodImplOptions.Synchronized)]
      remove
      {
        this.mObjectDeselected = (GraphicsEventHandler) Delegate.Remove((Delegate) this.mObjectDeselected, (Delegate) value);
      }
    }

    [SpecialName]
    protected virtual void raise_ObjectDeselected(string value0)
    {
      this.mObjectDeselected?.Invoke(value0);
    }

    public virtual event GraphicsEventHandler ObjectDeleted
    {
      [MethodImpl(MethodImplOptions.Synchronized)]
      add
      {
        this.mObjectDeleted = (GraphicsEventHandler) Delegate.Combine((Delegate) this.mObjectDeleted, (Delegate) value);
      }
      [MethodImpl(MethodImplOptions.Synchronized)]
      remove
      {
        this.mObjectDeleted = (GraphicsEventHandler) Delegate.Remove((Delegate) this.mObjectDeleted, (Delegate) value);
      }
    }

    [SpecialName]
    protected virtual void raise_ObjectDeleted(string value0)
    {
      this.mObjectDeleted?.Invoke(value0);
    }

    public virtual event SceneChangeEventHandler SceneChanged
    {
      [MethodImpl(MethodImplOptions.Synchronized)]
      add
      {
        this.mSceneChanged = (SceneChangeEventHandler) Delegate.Combine((Delegate) this.mSceneChanged, (Delegate) value);
      }
      [MethodImpl(MethodImplOptions.Synchronized)]
      remove
      {
        this.mSceneChanged = (SceneChangeEventHandler) Delegate.Remove((Delegate) this.mSceneChanged, (Delegate) value);
      }
    }

    [SpecialName]
    protected virtual void raise_SceneChanged()
    {
      this.mSceneChanged?.Invoke();
    }

    public virtual event SceneChangeEventHandler NewScene
    {
      [MethodImpl(MethodImplOptions.Synchronized)]
      add
      {
        this.mNewScene = (SceneChangeEventHandler) Delegate.Combine((Delegate) this.mNewScene, (Delegate) value);
      }
      [MethodImpl(MethodImplOptions.Synchronized)]
      remove
      {
        this.mNewScene = (SceneChangeEventHandler) Delegate.Remove((Delegate) this.mNewScene, (Delegate) value);
      }
    }

    [SpecialName]
    protected virtual void raise_NewScene()
    {
      this.mNewScene?.Invoke();
    }

    public virtual event GraphicsEventHandler ObjectTransformed
    {
      [MethodImpl(MethodImplOptions.Synchronized)]
      add
      {
        this.mObjectTransformed = (GraphicsEventHandler) Delegate.Combine((Delegate) this.mObjectTransformed, (Delegate) value);
      }
      [MethodImpl(MethodImplOptions.Synchronized)]
      remove
      {
        this.mObjectTransformed = (GraphicsEventHandler) Delegate.Remove((Delegate) this.mObjectTransformed, (Delegate) value);
      }
    }

    [SpecialName]
    protected virtual void raise_ObjectTransformed(string value0)
    {
      this.mObjectTransformed?.Invoke(value0);
    }

    /// <summary>
    /// When false, AcquireLock always returns true at once and ReleaseLock does nothing, so the
    /// mutex is bypassed.
    /// </summary>
    public virtual bool ThreadSafe
    {
      [return: MarshalAs(UnmanagedType.U1)] get
      {
        return this.mThreadSafe;
      }
      [param: MarshalAs(UnmanagedType.U1)] set
      {
        this.mThreadSafe = value;
      }
    }

    /// <summary>
    /// Reports only the flag kept by AcquireLock and ReleaseLock. It is not queried from the mutex.
    /// </summary>
    public virtual bool Locked
    {
      [return: MarshalAs(UnmanagedType.U1)] get
      {
        return this.mLocked;
      }
    }

    public virtual unsafe void Initialize()
    {
      Module1.ase(this.mEngine);
      GC.KeepAlive((object) this);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public virtual bool AcquireLock(int timeout)
    {
      if (!this.ThreadSafe)
        return true;
      // The timeout is in milliseconds, and -1 waits indefinitely. On timeout the method returns
      // false and leaves mLocked unchanged.
      if (!this.mEngineMutex.WaitOne(timeout))
        return false;
      this.mLocked = true;
      return true;
    }

    public virtual void ReleaseLock()
    {
      if (!this.ThreadSafe)
        return;
      // Mutex.ReleaseMutex throws ApplicationException when the calling thread does not own the
      // mutex, so the thread that acquired it must release it.
      this.mEngineMutex.ReleaseMutex();
      this.mLocked = false;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public virtual bool CreateObject(
      string id,
      Welvoro.Graphics.Base.GraphicsObject go,
      [MarshalAs(UnmanagedType.U1)] bool set_as_parent)
    {
      // The object is created under the current parent before its id is pushed. Example: with the
      // stack at [""], creating "A" with set_as_parent true puts A at the root, and a following
      // CreateObject("B", go) goes under A.
      bool flag = this.CreateObject(id, go);
      if (set_as_parent)
        this.mParentStack.Push((object) id);
      return flag;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public virtual bool CreateObject(string id, Welvoro.Graphics.Base.GraphicsObject go)
    {
      // Peek throws InvalidOperationException if the stack has been emptied.
      string parent = (string) this.mParentStack.Peek();
      // The last argument is true exactly when the top entry is the empty root marker, meaning the
      // object has no parent.
      return this.CreateObject(id, go, parent, parent == string.Empty);
    }

    public virtual void PushObject(string id, Welvoro.Graphics.Base.GraphicsObject go)
    {
      // Only the id is pushed. Later CreateObject calls nest under it until PopParent removes it.
      this.mParentStack.Push((object) id);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public virtual bool PopParent()
    {
      // Returns false only on an empty stack, so the root string.Empty entry can be popped too.
      // After that, CreateObject throws from Peek until ClearParentStack runs again, for example
      // through DeleteAll.
      if (this.mParentStack.Count <= 0)
        return false;
      this.mParentStack.Pop();
      return true;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public virtual unsafe bool Select(IntPtr obj)
    {
      // The IntPtr is reinterpreted as an osg.Node pointer. Selection events fire only when the
      // native call returns true.
      if (Module1.asq(this.mEngine, (osg.Node*) obj.ToPointer()))
      {
        this.RaiseSelectionEvents();
        GC.KeepAlive((object) this);
        return true;
      }
      GC.KeepAlive((object) this);
      return false;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public virtual unsafe bool Deselect(IntPtr obj)
    {
      if (Module1.asr(this.mEngine, (osg.Node*) obj.ToPointer()))
      {
        this.RaiseSelectionEvents();
        GC.KeepAlive((object) this);
        return true;
      }
      GC.KeepAlive((object) this);
      return false;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public virtual unsafe bool ToggleSelect(IntPtr obj)
    {
      if (Module1.ass(this.mEngine, (osg.Node*) obj.ToPointer()))
      {
        this.RaiseSelectionEvents();
        GC.KeepAlive((object) this);
        return true;
      }
      GC.KeepAlive((object) this);
      return false;
    }

    public virtual unsafe void DeselectAll()
    {
      // Events are raised only when Module1.ast returns true.
      if (Module1.ast(this.mEngine))
        this.RaiseSelectionEvents();
      GC.KeepAlive((object) this);
    }

    public virtual void InvalidateSelected()
    {
      this.RaiseSelectionTransformEvents();
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public virtual bool Update(string id, Welvoro.Graphics.Base.GraphicsObject go)
    {
      // The result of Delete is ignored, so the returned value comes only from CreateObject. The
      // recreated object goes under the current top of the parent stack, not necessarily under its
      // former parent.
      this.Delete(id);
      return this.CreateObject(id, go);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public virtual unsafe bool DeleteSelected()
    {
      // Deletion events are raised only when the native call returns true.
      if (Module1.ata(this.mEngine))
      {
        this.RaiseDeletionEvents();
        GC.KeepAlive((object) this);
        return true;
      }
      GC.KeepAlive((object) this);
      return false;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public virtual unsafe bool DeleteAll()
    {
      // The parent stack is reset before the native delete, so ids of deleted objects do not stay
      // on it as parents.
      this.ClearParentStack();
      bool flag = Module1.atb(this.mEngine);
      GC.KeepAlive((object) this);
      return flag;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public virtual bool SetColor(string id, Welvoro.Graphics.Base.Color color)
    {
      // Forwards to the three-argument overload with true as the last argument.
      return this.SetColor(id, color, true);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public virtual bool SetColorSelected(Welvoro.Graphics.Base.Color color)
    {
      return this.SetColorSelected(color, true);
    }

    public virtual unsafe void HideSelected()
    {
      Module1.aty(this.mEngine);
      // SceneChanged is raised without checking any result from Module1.aty.
      this.raise_SceneChanged();
      GC.KeepAlive((object) this);
    }

    public virtual unsafe void ShowHidden()
    {
      Module1.atz(this.mEngine);
      this.raise_SceneChanged();
      GC.KeepAlive((object) this);
    }

    public virtual unsafe void ShowOnlySelected()
    {
      Module1.aua(this.mEngine);
      this.raise_SceneChanged();
      GC.KeepAlive((object) this);
    }

    public virtual unsafe void FinishScene()
    {
      Module1.aue(this.mEngine);
      // Raises NewScene rather than SceneChanged.
      this.raise_NewScene();
      GC.KeepAlive((object) this);
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public virtual unsafe bool GroupSelected()
    {
      // The native result is returned, but SceneChanged is raised whether it is true or false.
      bool flag = Module1.ats(this.mEngine);
      this.raise_SceneChanged();
      GC.KeepAlive((object) this);
      return flag;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public virtual unsafe bool UnGroupSelected()
    {
      bool flag = Module1.att(this.mEngine);
      this.raise_SceneChanged();
      GC.KeepAlive((object) this);
      return flag;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public virtual unsafe bool AlignSelected(Welvoro.Graphics.Base.AlignFaces face, double distance)
    {
      // Convert.ToInt32 on the boxed enum yields its underlying integer value, which is what
      // Module1.atu receives.
      bool flag = Module1.atu(this.mEngine, Convert.ToInt32((object) face), distance);
      this.raise_SceneChanged();
      GC.KeepAlive((object) this);
      return flag;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public virtual unsafe bool AlignSelected(Welvoro.Graphics.Base.AlignFaces face)
    {
      // Same native entry as the overload above, called without a distance argument.
      bool flag = Module1.atu(this.mEngine, Convert.ToInt32((object) face));
      this.raise_SceneChanged();
      GC.KeepAlive((object) this);
      return flag;
    }

    [return: MarshalAs(UnmanagedType.U1)]
    public virtual unsafe bool CloseGapsOnSelected(Welvoro.Graphics.Base.Axis dir)
    {
      bool flag = Module1.atv(this.mEngine, Convert.ToInt32((object) dir));
      this.raise_SceneChanged();
      GC.KeepAlive((object) this);
      return flag;
    }

    private void DisposeEngine()
    {
      this.ReleaseEngine();
    }

    protected void ClearParentStack()
    {
      this.mParentStack.Clear();
      this.mParentStack.Push((object) string.Empty);
    }

    protected unsafe void SetTransformAndColor(
      std.NativeCharPointer* id,
      Welvoro.Graphics.Base.GraphicsObject go,
      [MarshalAs(UnmanagedType.U1)] bool absolute_xform)
    {
      // The transform is set before the color.
      this.SetTransform(id, go, absolute_xform);
      this.SetColor(id, go);
    }

    protected unsafe void SetTransformAndColor(
      std.NativeCharPointer* id,
      Welvoro.Graphics.Base.GridObject go,
      [MarshalAs(UnmanagedType.U1)] bool absolute_xform)
    {
      // Passes the grid on as a PlaneObject together with the same id and flag.
      this.SetTransformAndColor(id, (Welvoro.Graphics.Base.PlaneObject) go, absolute_xform);
    }

    [HandleProcessCorruptedStateExceptions]
    protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
    {
      // Both branches release the native engine, so a call with disposing false frees it as well.
      if (disposing)
      {
        this.ReleaseEngine();
      }
      else
      {
        this.ReleaseEngine();
      }
    }

    public void Dispose()
    {
      this.Dispose(true);
      // The engine is already released, so finalization is suppressed.
      GC.SuppressFinalize((object) this);
    }
  }
}
