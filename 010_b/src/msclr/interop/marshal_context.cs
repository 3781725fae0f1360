using System;
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace msclr.interop
{
/// <summary>
/// Collects cleanup objects in _clean_up_list and, when disposed, calls Dispose on each entry that
/// implements IDisposable.
/// </summary>
internal class marshal_context : IDisposable
{
  internal readonly LinkedList<object> _clean_up_list = new LinkedList<object>();

  public marshal_context()
  {
  }

  /// <summary>
  /// Runs in list order, and entries that are not IDisposable are skipped. The list is not cleared
  /// afterwards.
  /// </summary>
  private void CleanUp()
  {
    foreach (object cleanUp in _clean_up_list)
    {
      IDisposable disposable = cleanUp as IDisposable;
      if (disposable != null)
      {
        disposable.Dispose();
      }
    }
  }

  protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
  {
    // A call with disposing false does nothing.
    if (disposing)
    {
      CleanUp();
    }
  }

  public void Dispose()
  {
    Dispose(true);
    GC.SuppressFinalize(this);
  }
}
}
