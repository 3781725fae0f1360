/*
 * Declares the Shell32 ExtractIconEx import, which fills the given arrays with large and small
 * icon handles taken from a file.
 */
using System;
using System.Runtime.InteropServices;

namespace Welvoro.Comm.Gui.Forms
{
    class UnManagedMethods
    {
        [DllImport("Shell32", CharSet = CharSet.Auto)]
        internal static extern int ExtractIconEx([MarshalAs(UnmanagedType.LPTStr)]
            string lpszFile, int nIconIndex, IntPtr[] phIconLarge, IntPtr[] phIconSmall,
            int nIcons);
    }
}
