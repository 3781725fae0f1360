/*
 * Opaque 16-byte sequential struct standing in for a native C++ object, whose Destruct hands its
 * address to Module1.bir.
 */
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace osg
{
    [StructLayout(LayoutKind.Sequential, Size = 16)]
    [NativeCppClass]
    internal struct CopyOp
    {
      private long _data;

      [SpecialName]
      public static unsafe void Destruct(CopyOp* A_0)
      {
        Module1.bir(A_0);
      }
    }
}
