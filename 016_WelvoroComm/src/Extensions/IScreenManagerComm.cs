/*
 * A manager that refreshes and lists screens, finds the primary screen or the one holding a global
 * point, and converts points between global and per-screen coordinates. Every method except
 * IsVisibleOnAnyScreen takes a context, and that one alone uses a System.Drawing rectangle instead
 * of CBTuple points.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.AtomLists;

namespace Welvoro.Comm.Extensions
{
    public interface IScreenManagerComm : IContainerComm
    {
        /// <summary>
        /// The delegate takes no arguments, so a handler has to query the manager, for example
        /// through GetScreens, to see the new layout.
        /// </summary>
        event ScreenManagerConfigurationChanged OnScreenManagerConfigurationChanged;

        void RefreshScreens(ICommContext context);

        IScreenComm GetNewScreenComm(ICommContext context);

        IScreenComm GetPrimary(ICommContext context);

        String GetGroupId(ICommContext context);

        List<IScreenComm> GetScreens(ICommContext context);

        bool IsVisibleOnAnyScreen(System.Drawing.Rectangle rect);

        IScreenComm GetScreenFromPoint(CBTuple<int> global, ICommContext context);

        CBTuple<int> GetGlobalCoordinates(CBTuple<int> local, int screenIndex, ICommContext context);

        /// <summary>
        /// Takes no screen index, unlike GetGlobalCoordinates; choosing the screen is left to the
        /// implementation.
        /// </summary>
        CBTuple<int> GetLocalCoordinates(CBTuple<int> global, ICommContext context);
    }
}
