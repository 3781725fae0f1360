/*
 * Declares a Shell32 P/Invoke binding for ExtractIconEx, which copies large and small icon handles
 * from a file into arrays.
 */
using System;
using System.Runtime.InteropServices;

namespace Welvoro.Comm.Gui.Extensions
{
    internal class UnManagedMethods
    {
        [DllImport("Shell32", CharSet = CharSet.Auto)]
        internal static extern int ExtractIconEx([MarshalAs(UnmanagedType.LPTStr)] string lpszFile, int nIconIndex, IntPtr[] phIconLarge, IntPtr[] phIconSmall, int nIcons);
    }
}
