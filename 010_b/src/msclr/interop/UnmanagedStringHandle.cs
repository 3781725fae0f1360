/*
 * Copies a managed string into unmanaged UTF-16 memory, writes its address into the caller's char
 * pointer slot, and frees that memory when disposed.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

namespace msclr.interop
{
	internal class UnmanagedStringHandle : context_node_base, IDisposable
	{
		private IntPtr _ip;

		public unsafe UnmanagedStringHandle(char** _to_object, string _from_object)
		{
			// StringToHGlobalUni allocates a null-terminated copy. The handle keeps the pointer in
			// _ip so Dispose can free it.
			IntPtr ip = (_ip = Marshal.StringToHGlobalUni(_from_object));
			*(void**)_to_object = ip.ToPointer();
		}

		private void DestroyString()
		{
			FreeString();
		}

		private void FreeString()
		{
			if (_ip != IntPtr.Zero)
			{
				Marshal.FreeHGlobal(_ip);
			}
		}

		[HandleProcessCorruptedStateExceptions]
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
		{
			if (disposing)
			{
				FreeString();
				return;
			}
			// The finalizer path also frees the memory, through the same call.
			FreeString();
		}

		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}
	}
}
