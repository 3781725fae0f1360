using System;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UtilityControls
{
    // Where a tool's dialog appears, kept on the screen. A dialog opens beside the owner's toolbar
    // when asked and it fits, else centred on the owner (or the screen when there is no owner).
    //
    // A position the user has chosen this session wins over the placement. The memory is per form
    // name and stays in memory only; a new session opens the dialog on its default placement.
    public static class DialogPlacement
    {
        private const int Margin = 12;

        /// <summary>
        /// Keyed by key(form), so forms with the same name share one remembered position.
        /// </summary>
        private static readonly Dictionary<string, Point> s_moved = new Dictionary<string, Point>();
        private static readonly ConditionalWeakTable<Form, object> s_hooked = new ConditionalWeakTable<Form, object>();

        // Places the form manually before it is shown.
        public static void Place(Form form, bool beside)
        {
            Size size = form.Size;
            Rectangle candidate;
            Point remembered;
            Form owner = ownerOf(form);
            // A remembered spot keeps only the location; the size is the form's current one.
            if (s_moved.TryGetValue(key(form), out remembered))
                candidate = new Rectangle(remembered, size);
            else if (owner != null)
            {
                Rectangle client = owner.RectangleToScreen(owner.ClientRectangle);
                // The gap is scaled to the form's DPI.
                int gap = DpiUnits.Px(form, Margin);
                // Beside the owner's toolbar when the owner is a top-level window and the dialog
                // fits there, else on the owner's centre.
                candidate = beside && owner.Owner == null && PlacementGeometry.FitsBeside(client, size)
                    ? PlacementGeometry.Beside(client, toolbarBottom(owner, client), size, gap)
                    : PlacementGeometry.Centered(client, size);
            }
            else
            {
                Screen screen = Screen.FromControl(form);
                candidate = PlacementGeometry.Centered(screen.WorkingArea, size);
            }
            form.StartPosition = FormStartPosition.Manual;
            // Every candidate, remembered ones included, is pulled inside the working area of the
            // screen it mostly lies on, or the nearest one.
            form.Bounds = PlacementGeometry.Clamp(candidate, Screen.FromRectangle(candidate).WorkingArea);
            // Only moves made after the first Place are remembered.
            remember(form);
        }

        // For a form already open: re-seat after a size change. Centres on the owner.
        public static void Center(Form form)
        {
            Form owner = ownerOf(form);
            // Unlike Place, this centres on the owner's whole window bounds, not its client area.
            Rectangle candidate = PlacementGeometry.Centered(owner != null ? owner.Bounds : Screen.FromControl(form).WorkingArea, form.Size);
            form.StartPosition = FormStartPosition.Manual;
            form.Bounds = PlacementGeometry.Clamp(candidate, Screen.FromRectangle(candidate).WorkingArea);
        }

        // Pulls the form back inside the working area of its screen.
        public static void KeepOnScreen(Form form)
        {
            form.Bounds = PlacementGeometry.Clamp(form.Bounds, Screen.FromRectangle(form.Bounds).WorkingArea);
        }

        private static string key(Form form)
        {
            // Unnamed forms fall back to the type name, so all unnamed instances of one class
            // share a position.
            if (!string.IsNullOrEmpty(form.Name)) return form.Name;
            return form.GetType().FullName;
        }

        // Remembers where the user leaves the window after moving or resizing it in the normal state.
        private static void remember(Form form)
        {
            if (s_hooked.TryGetValue(form, out _)) return;
            s_hooked.Add(form, null);
            // ResizeEnd fires after both moves and resizes; maximized or minimized states are not
            // recorded.
            form.ResizeEnd += (sender, e) => { if (form.WindowState == FormWindowState.Normal) s_moved[key(form)] = form.Location; };
        }

        // The form's owner, else the active form, else the first open form; each must be
        // another visible, non-minimized form.
        private static Form ownerOf(Form form)
        {
            Form active = form.Owner;
            if (usable(active, form)) return active;
            active = Form.ActiveForm;
            if (usable(active, form)) return active;
            foreach (Form open in Application.OpenForms)
                if (usable(open, form)) return open;
            return null;
        }

        private static bool usable(Form owner, Form form)
        {
            return owner != null && !object.ReferenceEquals(owner, form) && owner.Visible && owner.WindowState != FormWindowState.Minimized;
        }

        // Bottom of the lowest visible strip in the owner's top third that spans at least half its
        // width. StatusStrips and drop-downs are excluded.
        private static int toolbarBottom(Form owner, Rectangle client)
        {
            // With no qualifying strip, the client top is returned.
            int bottom = client.Top;
            // The top third: a client 900px high starting at 100 gives a band edge at 400.
            int band = client.Top + client.Height / 3;
            foreach (ToolStrip strip in strips(owner))
            {
                Rectangle screen = strip.RectangleToScreen(strip.ClientRectangle);
                if (screen.Top < band && screen.Width >= client.Width / 2) bottom = Math.Max(bottom, screen.Bottom);
            }
            return bottom;
        }

        private static IEnumerable<ToolStrip> strips(Control parent)
        {
            foreach (Control child in parent.Controls)
            {
                // A hidden control is skipped together with everything inside it.
                if (!child.Visible) continue;
                ToolStrip strip = child as ToolStrip;
                if (strip != null && !(strip is StatusStrip) && !(strip is ToolStripDropDown)) yield return strip;
                // Every visible child is searched, strips included, so nested strips are found
                // too.
                foreach (ToolStrip deeper in strips(child)) yield return deeper;
            }
        }
    }
}
