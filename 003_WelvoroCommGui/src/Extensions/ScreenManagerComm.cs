using System.Collections.Generic;
using System.Drawing;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;
using DynamicTypeDescriptor;
using System;
using System.Windows.Forms;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.Extensions
{
    /// <summary>
    /// ScreenManagerComm is the IScreenManagerComm implementation for the comm extension library. Its main
    /// purpose is to house one or more IScreenComms. The IScreenComms are updated by calling the
    /// RefreshScreens method which will make sure the IScreenComms are in sync with the actual monitor
    /// infrastructure.
    /// </summary>
    public class ScreenManagerComm : ContainerComm, IScreenManagerComm
    {
        /// <summary>
        /// Private field for the index of the primary screen.
        /// </summary>
        int m_primaryIndex;

        /// <summary>
        /// Event for changes of the screen manager configuration.
        /// </summary>
        public event ScreenManagerConfigurationChanged OnScreenManagerConfigurationChanged;

        /// <summary>
        /// Simple utility that tells the caller if supplied rectangle intersects the working area of any screen.
        /// </summary>
        public bool IsVisibleOnAnyScreen(Rectangle rect)
        {
            // Reads the live monitor list rather than the stored screen comms, so this stays
            // correct even before RefreshScreens has run.
            foreach (Screen screen in Screen.AllScreens)
            {
                // Working areas exclude taskbars and docked bars, so a rectangle lying only under
                // the taskbar counts as not visible.
                if (screen.WorkingArea.IntersectsWith(rect))
                {
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// IScreenManagerComm method that returns all the IScreenComms 
        /// </summary>
        public virtual List<IScreenComm> GetScreens(ICommContext context)
        {
            // Get the screen from the screen comms in the container
            List<IScreenComm> screens = GetCommChildren<IScreenComm>(false);

            // If there are not screens, somehow we didn't get the screens
            // loaded. Refresh the screens.
            if (screens.Count == 0)
            {
                // An empty container is taken to mean the screens were never loaded; a refresh
                // fills it from the live monitors.
                RefreshScreens(context);
                screens = GetCommChildren<IScreenComm>(false);
            }

            return screens;
        }

        /// <summary>
        /// IScreenManagerComm method that returns the group id for the IScreenComms
        /// </summary>
        [LaunchableMethod("Screen")]
        public virtual string GetGroupId(ICommContext context)
        {
            List<string> strings = new List<string>();

            List<IScreenComm> screens = GetScreens(context);

            // The screen count goes first so configurations with different numbers of monitors
            // never give the same id, e.g. "2;a;b" versus "3;a;b;c".
            strings.Add(screens.Count.ToString());

            foreach (IScreenComm screen in screens)
            {
                strings.Add(screen.GetShortToken(context));
            }

            // The id changes whenever the count or any screen's short token changes, so it works
            // as a key for a monitor layout.
            return StringUtilities.JoinByString(strings, ";");
        }

        /// <summary>
        /// IScreenManagerComm method that returns the screen associated with the global position
        /// in pixels.
        /// </summary>
        public virtual IScreenComm GetScreenFromPoint(CBTuple<int> global, ICommContext context)
        {
            foreach (IScreenComm screen in GetScreens(context))
            {
                // Rectangle.Contains excludes the right and bottom edges, so a point on a shared
                // border belongs to the screen whose left or top edge it touches.
                if (screen.ScreenBounds.GetAsRectangle(context).Contains(new Point(global.First, global.Second)))
                {
                    return screen;
                }
            }

            // Returns null for points outside every screen, such as gaps between monitors of
            // different sizes.
            return null;
        }

        /// <summary>
        /// IScreenManagerComm method that returns the global coordinates for the given local
        /// coordinates on the screen with the given index.
        /// </summary>
        public virtual CBTuple<int> GetGlobalCoordinates(CBTuple<int> local, int screenIndex, ICommContext context)
        {
            // Index follows the order from GetScreens, which matches Screen.AllScreens at the last
            // refresh; an out-of-range index throws.
            IScreenComm screen = GetScreens(context)[screenIndex];

            // Example: local (100, 50) on a screen whose bounds start at (1920, 0) gives global
            // (2020, 50).
            return new CBTuple<int>(local.First + screen.ScreenBounds.X.Value, local.Second + screen.ScreenBounds.Y.Value);
        }

        /// <summary>
        /// IScreenManagerComm method that returns the local coordinates for a given global position
        /// in pixels. This finds the screen comm that overlaps the pixel and uses that to determine
        /// the local position.
        /// </summary>
        public virtual CBTuple<int> GetLocalCoordinates(CBTuple<int> global, ICommContext context)
        {
            // Null when the point is off every screen; the point is then on no screen and is
            // returned as it is.
            IScreenComm screen = GetScreenFromPoint(global, context);
            if (screen == null)
            {
                return global;
            }

            // Reverse of GetGlobalCoordinates: global (2020, 50) on a screen at (1920, 0) gives
            // local (100, 50).
            return new CBTuple<int>(global.First - screen.ScreenBounds.X.Value, global.Second - screen.ScreenBounds.Y.Value);
        }

        /// <summary>
        /// IScreenManagerComm method that returns the primary screen comm
        /// </summary>
        public virtual IScreenComm GetPrimary(ICommContext context)
        {
            // m_primaryIndex is only set by RefreshScreens; GetScreens triggers a refresh when
            // no screens have been loaded yet.
            return GetScreens(context)[m_primaryIndex];
        }

        /// <summary>
        /// IScreenManagerComm method that returns a new screen comm
        /// </summary>
        public virtual IScreenComm GetNewScreenComm(ICommContext context)
        {
            // Virtual so subclasses can supply their own screen comm type.
            return (IScreenComm)CommFactory.GetComm("IScreenComm");
        }

        /// <summary>
        /// IScreenManagerComm method that refreshes the screen comms by reading the
        /// current monitor configuration.
        /// </summary>
        public virtual void RefreshScreens(ICommContext context)
        {
            // Remove all screens
            Clear<IScreenComm>();

            // Screen index
            int screenIndex = 0;

            // For each screen construct a screen comm
            foreach (Screen screen in Screen.AllScreens)
            {
                // Old screen comms were cleared above, so every refresh builds a fresh set and
                // keeps no per-screen state.
                IScreenComm newScreen = GetNewScreenComm(context);

                // Update the screen in the container
                newScreen.Name = StringUtilities.GetSafeNameString(screen.DeviceName);
                // Added before the values are set; the values are written onto the instance after
                // it is in the container.
                Add(newScreen);

                // Update the values
                newScreen.ScreenBitsPerPixel = screen.BitsPerPixel;
                newScreen.ScreenIsPrimary = screen.Primary;
                newScreen.ScreenId = screen.DeviceName;
                // Index matches position in Screen.AllScreens, which GetGlobalCoordinates and
                // m_primaryIndex depend on.
                newScreen.ScreenIndex = screenIndex;

                // Initialize the values
                newScreen.ScreenBounds.X.Value = screen.Bounds.X;
                newScreen.ScreenBounds.Y.Value = screen.Bounds.Y;
                newScreen.ScreenBounds.Width.Value = screen.Bounds.Width;
                newScreen.ScreenBounds.Height.Value = screen.Bounds.Height;
                newScreen.ScreenWorkingArea.X.Value = screen.WorkingArea.X;
                newScreen.ScreenWorkingArea.Y.Value = screen.WorkingArea.Y;
                newScreen.ScreenWorkingArea.Width.Value = screen.WorkingArea.Width;
                newScreen.ScreenWorkingArea.Height.Value = screen.WorkingArea.Height;

                if (screen.Primary)
                {
                    // If no screen reports Primary, the index from an earlier refresh is kept.
                    m_primaryIndex = screenIndex;
                }

                ++screenIndex;
            }

            // The screen comms were rebuilt, so listeners are told the configuration changed.
            OnScreenManagerConfigurationChanged?.Invoke();
        }
    }
}
