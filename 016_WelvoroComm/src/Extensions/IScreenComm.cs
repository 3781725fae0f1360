/*
 * One screen: id, index, primary flag, bits per pixel, get-only bounds and working area as integer
 * quads, and long and short token strings for a context.
 */
using System;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.AtomLists;

namespace Welvoro.Comm.Extensions
{
    public interface IScreenComm : IContainerComm
    {
        String ScreenId { get; set; }

        int ScreenIndex { get; set; }

        bool ScreenIsPrimary { get; set; }

        int ScreenBitsPerPixel { get; set; }

        IntegerQuadComm ScreenBounds { get; }

        IntegerQuadComm ScreenWorkingArea { get; }

        String GetToken(ICommContext context);

        String GetShortToken(ICommContext context);
    }
}
