/*
 * Eight-byte native pointer slot whose ReleaseHandle passes a nonzero stored value to Module1.bil,
 * then zeroes the slot.
 */
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace osg
{
    [StructLayout(LayoutKind.Sequential, Size = 8)]
    [NativeCppClass]
    internal struct NativePointerHandle
    {
      private long _pointer;

      [SpecialName]
      public static unsafe void ReleaseHandle(NativePointerHandle* A_0)
      {
        ulong num1 = (ulong) *(long*) A_0;
        if (num1 != 0UL)
          Module1.bil(num1);
        *(long*) A_0 = 0L;
      }
    }
}
