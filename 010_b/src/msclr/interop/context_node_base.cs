/*
 * context_node_base marks a type as needing a marshaling context through the static flag
 * _Needs_Context. NativeBufferHandle derives from it and, on either Dispose path, hands its _ptr
 * to Module1.bih, using GC.KeepAlive to keep the instance reachable until that call returns.
 */
using System;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

namespace msclr.interop
{
  internal class context_node_base
  {
    /// <summary>
    /// Static flag inherited by every subclass and set to true at type load.
    /// </summary>
    public static bool _Needs_Context = true;
  }
    internal class NativeBufferHandle : context_node_base, IDisposable
    {
        private unsafe sbyte* _ptr;

        private unsafe void DestroyBuffer()
        {
            Module1.bih((void*)_ptr);
            GC.KeepAlive((object)this);
        }

        private unsafe void FinalizeBuffer()
        {
            Module1.bih((void*)_ptr);
            GC.KeepAlive((object)this);
        }

        [HandleProcessCorruptedStateExceptions]
        protected virtual unsafe void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (disposing)
            {
                Module1.bih((void*)_ptr);
                GC.KeepAlive((object)this);
            }
            else
            {
                FinalizeBuffer();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize((object)this);
        }
    }
}
