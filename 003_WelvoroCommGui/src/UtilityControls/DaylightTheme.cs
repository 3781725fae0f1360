/*
 * Themes Windows Forms UI at runtime in a light palette. Embedded Inter and IBM Plex Mono faces
 * are loaded once, on first use, behind a lock; if loading fails, Segoe UI and Consolas are used
 * instead. Apply walks a form or control tree: it swaps legacy system fonts for theme faces,
 * replaces system greys and black text, and restyles grids, group boxes, menus and plain buttons.
 * It also subscribes to ControlAdded so controls added later are styled the same way. Buttons and
 * group boxes are owner-painted through Paint handlers, with per-button hover, press and primary
 * state kept in a weak table. Caption colours are set through DWM once the form has a handle.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Text;
using System.IO;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UtilityControls
{
    /// <summary>
    /// Light theme applied at runtime to forms and their controls: embedded fonts, theme colours,
    /// flat borders and painted buttons.
    /// </summary>
    public static class DaylightTheme
    {
        /// <summary>
        /// Font files embedded as resources, one private collection per group.
        /// </summary>
        static readonly string[][] s_fontFiles = {
            new[] { "Inter-Regular.ttf", "Inter-Bold.ttf" },
            new[] { "Inter-SemiBold.ttf" },
            new[] { "InterTabular-Regular.ttf", "InterTabular-Bold.ttf" },
            new[] { "IBMPlexMono-Regular.ttf" },
        };

        /// <summary>
        /// Family names that are replaced by the theme's faces.
        /// </summary>
        static readonly HashSet<string> s_legacyFamilies = new HashSet<string>(StringComparer.OrdinalIgnoreCase) {
            "Microsoft Sans Serif", "MS Sans Serif", "Sans Serif", "Tahoma", "Verdana", "Arial", "Segoe UI"
        };

        /// <summary>
        /// Button captions, compared without '&amp;' and surrounding spaces, that make a newly
        /// styled button primary (accent-filled).
        /// </summary>
        static readonly HashSet<string> s_primaryText = new HashSet<string>(StringComparer.OrdinalIgnoreCase) {
            "OK", "Submit Job", "Submit", "Save", "Accept"
        };
        /// <summary>
        /// Captions of buttons that setCancelButton may bind to Escape, matched the same way as the
        /// primary captions.
        /// </summary>
        static readonly HashSet<string> s_cancelText = new HashSet<string>(StringComparer.OrdinalIgnoreCase) {
            "Cancel", "Close"
        };
        /// <summary>
        /// Guards the one-time font load so two threads reaching load() together do not both build
        /// the collections.
        /// </summary>
        static readonly object s_loadLock = new object();
        /// <summary>
        /// Maps each styled button to its paint state; the weak keys let disposed buttons be
        /// collected without being removed from the table.
        /// </summary>
        static readonly ConditionalWeakTable<ButtonBase, ButtonLook> s_buttons = new ConditionalWeakTable<ButtonBase, ButtonLook>();
        /// <summary>
        /// Controls already subscribed to ControlAdded; Apply(Form) also uses membership here as
        /// its "already themed" marker, since watch(form) adds the form.
        /// </summary>
        static readonly ConditionalWeakTable<Control, object> s_watched = new ConditionalWeakTable<Control, object>();

        // The palette. One blue accent; red/amber/green reserved for meaning; white grounds.
        public static readonly Color Ground = Color.FromArgb(0xf5, 0xf5, 0xf5);
        public static readonly Color Surface = Color.White;
        public static readonly Color Well = Color.FromArgb(0xe8, 0xe8, 0xe8);
        public static readonly Color Hover = Color.FromArgb(0xe0, 0xe0, 0xe0);
        public static readonly Color Pressed = Color.FromArgb(0xd0, 0xd0, 0xd0);
        public static readonly Color Border = Color.FromArgb(0xcc, 0xcc, 0xcc);
        public static readonly Color Hairline = Color.FromArgb(0xe0, 0xe3, 0xe6);
        public static readonly Color Ink = Color.FromArgb(0x1a, 0x1a, 0x1a);
        public static readonly Color InkSecondary = Color.FromArgb(0x66, 0x66, 0x66);
        public static readonly Color InkMuted = Color.FromArgb(0x99, 0x99, 0x99);
        public static readonly Color Accent = Color.FromArgb(0x15, 0x65, 0xc0);
        public static readonly Color AccentHover = Color.FromArgb(0x0d, 0x47, 0xa1);
        public static readonly Color AccentDim = Color.FromArgb(0xe3, 0xf2, 0xfd);
        public static readonly Color Danger = Color.FromArgb(0xc6, 0x28, 0x28);
        public static readonly Color Warning = Color.FromArgb(0x8a, 0x53, 0x00);
        public static readonly Color Success = Color.FromArgb(0x25, 0x6d, 0x32);
        /// <summary>
        /// Worked value: Danger is (198,40,40), so at 0.10 red becomes round(255 - 57*0.1) = 249,
        /// and green and blue become round(233.5) = 234. The result is (249,234,234).
        /// </summary>
        public static readonly Color InvalidTint = Tint(Danger, 0.10);
        public static readonly Color WarningTint = Tint(Warning, 0.12);

        // Two sizes, in points.
        public const float BodySize = 8.25f;
        /// <summary>
        /// Fonts at or below BodySize + 1.5 (9.75pt) are snapped to BodySize by Translate; anything
        /// larger keeps its own size.
        /// </summary>
        public const float TitleSize = 12f;

        /// <summary>
        /// These must equal the Name of a family inside the embedded files exactly, because
        /// family() compares names ordinally and throws when none matches.
        /// </summary>
        const string FamilyText = "Inter";
        const string FamilyStrong = "Inter SemiBold";
        const string FamilyData = "Inter Tabular";
        const string FamilyMono = "IBM Plex Mono";

        /// <summary>
        /// Null after a failed load, which Translate and style read as "fallback fonts in use,
        /// translate nothing".
        /// </summary>
        static List<PrivateFontCollection> s_fonts;
        /// <summary>
        /// Volatile so the unlocked fast-path read in load() sees the flag only after the fonts it
        /// guards have been assigned.
        /// </summary>
        static volatile bool s_loaded;
        /// <summary>
        /// Shared instances; Translate returns them for regular body-size text, and paintButton
        /// relies on reference identity with s_body.
        /// </summary>
        static Font s_body, s_strong, s_title, s_data, s_mono;

        /// <summary>
        /// Used to make the in-memory font data visible to GDI as well as to GDI+; its return value
        /// and count are not examined.
        /// </summary>
        [DllImport("gdi32.dll")]
        extern static IntPtr AddFontMemResourceEx(IntPtr pbFont, uint cbFont, IntPtr pdv, ref uint pcFonts);

        /// <summary>
        /// Each accessor triggers the lazy load, so the first read of any font pays for reading all
        /// embedded files.
        /// </summary>
        public static Font Body { get { load(); return s_body; } }
        public static Font Strong { get { load(); return s_strong; } }
        public static Font Title { get { load(); return s_title; } }
        /// <summary>Inter with tabular figures.</summary>
        public static Font Data { get { load(); return s_data; } }
        /// <summary>IBM Plex Mono, for values that are read as code.</summary>
        public static Font Mono { get { load(); return s_mono; } }

        /// <summary>
        /// Double-checked locking: the first check skips the lock once loaded, and the second
        /// inside it stops a waiting thread from loading again.
        /// </summary>
        static void load()
        {
            if (s_loaded) return;
            lock (s_loadLock) {
                if (!s_loaded) {
                    // loadFonts catches every exception itself, so the flag is set whether the
                    // theme faces or the fallback fonts were loaded.
                    loadFonts();
                    s_loaded = true;
                }
            }
        }

        static void loadFonts()
        {
            // Any failure, such as a missing resource, a font family not found or a font API
            // error, falls through to the single fallback branch below.
            try {
                var fonts = new List<PrivateFontCollection>();
                // Each group becomes its own PrivateFontCollection, and family() searches them in
                // this order.
                foreach (var files in s_fontFiles) {
                    var collection = new PrivateFontCollection();
                    fonts.Add(collection);
                    foreach (var file in files) {
                        using (var stream = typeof(DaylightTheme).Assembly.GetManifestResourceStream(
                            "Welvoro.Comm.Gui.Resources." + file)) {
                            // Resource names are the namespace prefix plus the file name, so a
                            // file that is not embedded under exactly that name aborts the whole
                            // load.
                            if (stream == null) throw new FileNotFoundException(file);
                            // Stream.Read may return fewer bytes than asked, so the loop keeps
                            // reading until the array is full.
                            var bytes = new byte[stream.Length];
                            int read = 0;
                            while (read < bytes.Length)
                                read += stream.Read(bytes, read, bytes.Length - read);

                            // The memory GDI+ refers to must outlive the collection itself.
                            var buffer = Marshal.AllocCoTaskMem(bytes.Length);
                            // AddMemoryFont needs unmanaged memory, so the managed bytes are
                            // copied into the block allocated above.
                            Marshal.Copy(bytes, 0, buffer, bytes.Length);
                            collection.AddMemoryFont(buffer, bytes.Length);

                            // Also register with GDI so text drawn by TextRenderer can resolve the family.
                            uint installed = 0;
                            AddFontMemResourceEx(buffer, (uint)bytes.Length, IntPtr.Zero, ref installed);
                        }
                    }
                }

                // Must be assigned before the family() calls below, which iterate s_fonts; if one
                // of them throws, the catch block resets it to null.
                s_fonts = fonts;
                s_body = new Font(family(FamilyText), BodySize, FontStyle.Regular, GraphicsUnit.Point);
                s_strong = new Font(family(FamilyStrong), BodySize, FontStyle.Regular, GraphicsUnit.Point);
                s_title = new Font(family(FamilyStrong), TitleSize, FontStyle.Regular, GraphicsUnit.Point);
                s_data = new Font(family(FamilyData), BodySize, FontStyle.Regular, GraphicsUnit.Point);
                s_mono = new Font(family(FamilyMono), BodySize, FontStyle.Regular, GraphicsUnit.Point);

                // The renderer's tooltip uses the same faces.
                Ai.Renderer.ToolTip.TitleFont = s_strong;
                // Set only on success; on the fallback path these properties are left as they
                // were.
                Ai.Renderer.ToolTip.TextFont = s_body;
            }
            catch (Exception ex) {
                // Never leave s_loaded without fonts — every painter dereferences them.
                Console.WriteLine("DaylightTheme: Inter not loaded ({0}); using Segoe UI.", ex.Message);
                // Nulling this makes Translate return fonts unchanged and stops style from forcing
                // the data face onto text entry.
                s_fonts = null;
                s_body = new Font("Segoe UI", 9f, FontStyle.Regular, GraphicsUnit.Point);
                s_strong = new Font("Segoe UI Semibold", 9f, FontStyle.Regular, GraphicsUnit.Point);
                s_title = new Font("Segoe UI Semibold", TitleSize, FontStyle.Regular, GraphicsUnit.Point);
                // No tabular face exists in the fallback, so data text shares the body font
                // instance.
                s_data = s_body;
                s_mono = new Font("Consolas", 9f, FontStyle.Regular, GraphicsUnit.Point);
            }
        }

        /// <summary>
        /// Linear search across all collections; it throws FileNotFoundException when no family of
        /// that exact name exists.
        /// </summary>
        static FontFamily family(string name)
        {
            foreach (var collection in s_fonts)
                foreach (var candidate in collection.Families)
                    if (candidate.Name == name) return candidate;
            throw new FileNotFoundException(name);
        }

        /// <summary>
        /// Mixes the colour with white.
        /// At amount = 0 the result is white; at 1, the colour itself.
        /// </summary>
        public static Color Tint(Color color, double amount)
        {
            // Linear blend toward 255 per channel. Amounts outside 0..1 can produce values outside
            // 0..255, which FromArgb rejects with an exception. Alpha is dropped, so the result is
            // always opaque.
            return Color.FromArgb(
                (int)Math.Round(255 + (color.R - 255) * amount),
                (int)Math.Round(255 + (color.G - 255) * amount),
                (int)Math.Round(255 + (color.B - 255) * amount));
        }

        /// <summary>
        /// Maps a font of one of the legacy system families onto the theme's faces; any other font is
        /// returned unchanged.
        /// </summary>
        /// <param name="data">Render the value as numeric data, in tabular figures.</param>
        public static Font Translate(Font font, bool data)
        {
            // Loading first guarantees s_fonts reflects the final outcome, so the null test below
            // distinguishes fallback mode.
            load();
            // Only fonts whose family is in the legacy set are replaced; null input returns null,
            // which styleGrid relies on for its '?? Data' default.
            if (font == null || s_fonts == null || !s_legacyFamilies.Contains(font.Name))
                return font;
            // Example: 9pt Tahoma becomes 8.25pt, while 10pt stays 10pt.
            float size = font.SizeInPoints <= BodySize + 1.5f ? BodySize : font.SizeInPoints;
            var style = font.Style;

            // The data flag picks tabular figures and, via the condition below, keeps bold as a
            // real style instead of switching face.
            var familyName = data ? FamilyData : FamilyText;

            // Bold text below title size takes the semibold face instead of a synthesized bold.
            if ((style & FontStyle.Bold) != 0 && !data && size < TitleSize) {
                // Example: 9pt bold Tahoma, not data, snaps to 8.25 < 12, so it becomes Inter
                // SemiBold Regular and the check below returns the shared s_strong.
                familyName = FamilyStrong;
                style &= ~FontStyle.Bold;
            }

            var replacement = family(familyName);
            // If the chosen face lacks the requested style, such as italic, the original font is
            // kept rather than synthesizing one.
            if (!replacement.IsStyleAvailable(style)) return font;

            // Returning the shared instances keeps identity checks (ReferenceEquals in Apply,
            // style and paintButton) working and avoids creating a Font per control.
            if (size == BodySize && style == FontStyle.Regular) {
                if (familyName == FamilyText) return s_body;
                if (familyName == FamilyStrong) return s_strong;
                if (familyName == FamilyData) return s_data;
            }
            // Every other size or style combination yields a new Font instance per call.
            return new Font(replacement, size, style, GraphicsUnit.Point);
        }

        // ---------------------------------------------------------------- forms & controls

        public static void Apply(Form form)
        {
            // A form is themed only once.
            object applied;
            // Membership in s_watched means Apply already ran for this form, which makes repeated
            // calls no-ops.
            if (form == null || s_watched.TryGetValue(form, out applied)) return;
            load();
            // Layout is suspended while fonts change across the tree so controls are not
            // re-laid-out once per change; the finally resumes it even if styling throws.
            form.SuspendLayout();
            try {
                var font = Translate(form.Font, false);
                // The reference check avoids reassigning an unchanged font, which would still
                // raise FontChanged and relayout.
                if (!ReferenceEquals(font, form.Font)) form.Font = font;
                form.BackColor = Surface;
                form.ForeColor = Ink;
                // Children are styled directly; the form itself only gets the colours set above,
                // not recolor or style.
                foreach (Control child in form.Controls)
                    style(child);
                // Subscribes the form so controls added at runtime are styled too.
                watch(form);

                if (form.MainMenuStrip != null)
                    DaylightMenuRenderer.ApplyToDesignedMenu(form.MainMenuStrip);

                // Runs after styling, because it scans every nested Button on the form. A hidden
                // form reports every button invisible, so the scan waits until it is shown.
                if (form.Visible) setCancelButton(form);
                else form.Shown += (s, e) => setCancelButton(form);
            }
            finally {
                // Passing true performs the pending layout immediately with the new fonts.
                form.ResumeLayout(true);
            }

            // DWM attributes need a window handle, so caption painting is deferred to
            // HandleCreated when none exists yet.
            if (form.IsHandleCreated)
                paintCaption(form);
            else
                form.HandleCreated += (s, e) => paintCaption(form);
        }

        /// <summary>
        /// Entry point for any control; forms take the full path, including the cancel button and
        /// caption, while other roots only get the recursive style.
        /// </summary>
        public static void Apply(Control root)
        {
            // Forms go through the full form path; any other control is styled directly.
            if (root is Form form) {
                Apply(form);
            }
            else {
                load();
                style(root);
            }
        }

        /// <summary>
        /// Restyles one control and its children and, by subscribing, every control added to it later.
        /// </summary>
        static void style(Control control)
        {
            // Captured for the font-inheritance test below; a parentless control is always treated
            // as having its own font.
            var parent = control.Parent;
            // These types take text entry and so get the tabular data face.
            var textEntry = control is TextBoxBase || control is ComboBox || control is UpDownBase
                || control is DataGridView;

            // A control with its own font gets it translated; one inheriting its parent's font only
            // switches to the data face when it takes text entry.
            if (parent == null || !ReferenceEquals(control.Font, parent.Font)) {
                // ReferenceEquals works as an inheritance test because a control without its own
                // font returns its parent's Font instance.
                var font = Translate(control.Font, textEntry);
                if (!ReferenceEquals(font, control.Font)) control.Font = font;
            }
            else if (textEntry && s_fonts != null) {
                // Assigning here gives the control its own font, so later parent font changes no
                // longer flow to it.
                control.Font = s_data;
            }
            // Colours are fixed before type-specific styling so that checks such as isPlainBack
            // see the recoloured parent background.
            recolor(control);

            // Only the first matching type branch applies, so each control gets at most one
            // specialised treatment.
            if (control is Button button) {
                StyleButton(button, false);
            }
            else if (control is DataGridView grid) {
                styleGrid(grid);
            }
            else if (control is TabPage page) {
                // Visual-style tab pages paint their own background, so this is turned off for the
                // white BackColor to show.
                page.UseVisualStyleBackColor = false;
                page.BackColor = Surface;
            }
            else if (control is TreeView tree) {
                // Only the 3D border is flattened; a control with no border or a single border is
                // left alone.
                if (tree.BorderStyle == BorderStyle.Fixed3D) tree.BorderStyle = BorderStyle.FixedSingle;
            }
            else if (control is ListView list) {
                if (list.BorderStyle == BorderStyle.Fixed3D) list.BorderStyle = BorderStyle.FixedSingle;
            }
            else if (control is MenuStrip menuStrip) {
                DaylightMenuRenderer.ApplyToDesignedMenu(menuStrip);
            }
            else if (control is GroupBox group) {
                styleGroup(group);
            }

            // Context menus are themed per control, including controls added later through the
            // ControlAdded subscription.
            if (control.ContextMenuStrip != null)
                DaylightMenuRenderer.ApplyToDesignedMenu(control.ContextMenuStrip);

            // Recursion is depth-first, so a parent's font and colours are settled before its
            // children compare against them.
            foreach (Control child in control.Controls)
                style(child);
            // Subscribing after recursion means the existing children are not styled twice by the
            // handler.
            watch(control);
        }

        static void watch(Control control)
        {
            // The weak-table check makes watch idempotent, so a control restyled through
            // ControlAdded never gains a second handler.
            object already;
            if (s_watched.TryGetValue(control, out already)) return;
            s_watched.Add(control, null);
            // The handler styles the added control and, through style's recursion and watch,
            // everything inside it.
            control.ControlAdded += (sender, e) => style(e.Control);
        }

        /// <summary>
        /// Replaces the system greys and black text with the theme's ground and ink.
        /// </summary>
        static void recolor(Control control)
        {
            // Editable controls and push buttons keep their colours.
            if (control is TextBoxBase || control is ComboBox || control is UpDownBase ||
                (control is ButtonBase && !(control is CheckBox) && !(control is RadioButton))) return;

            // Only colours equal to the listed system greys are touched; any custom background set
            // in the designer is preserved.
            var back = control.BackColor;
            if (back == SystemColors.Control || back == SystemColors.ControlLight || back == SystemColors.ButtonFace) {
                // Resetting makes the control inherit its parent's background again, for example
                // white from a themed form.
                control.ResetBackColor();
                // If the reset still yields the system grey, the parent's colour is copied
                // explicitly.
                if (control.BackColor == SystemColors.Control && control.Parent != null)
                    control.BackColor = control.Parent.BackColor;
            }

            // Black set as an explicit colour is matched by ARGB value, since Color equality also
            // compares names.
            var fore = control.ForeColor;
            if (fore == SystemColors.ControlText || fore == SystemColors.WindowText ||
                fore.ToArgb() == Color.Black.ToArgb()) {
                control.ResetForeColor();
                // After the reset the colour is inherited; Ink is forced only when that inherited
                // value differs from the parent's.
                if (control.Parent != null && control.ForeColor != control.Parent.ForeColor)
                    control.ForeColor = Ink;
            }
        }

        /// <summary>
        /// Swaps the etched frame for the paintGroup drawing on top of the standard rendering.
        /// </summary>
        static void styleGroup(GroupBox box)
        {
            // A system-drawn box would not show the painted caption.
            if (box.FlatStyle == FlatStyle.System) box.FlatStyle = FlatStyle.Standard;

            // Removing before adding keeps exactly one paint handler even if a box is styled more
            // than once.
            box.Paint -= paintGroup;
            box.Paint += paintGroup;
            box.Invalidate();
        }

        /// <summary>
        /// Paints the box with the background behind it, then the caption and a single hairline in place
        /// of the etched frame.
        /// </summary>
        static void paintGroup(object sender, PaintEventArgs e)
        {
            // Paints over whatever the standard GroupBox drew, using the box's client area.
            var box = (GroupBox)sender;
            var graphics = e.Graphics;

            // Fill with the first opaque background found up the parent chain.
            Control ground = box;
            while (ground.BackColor.A < 255 && ground.Parent != null) ground = ground.Parent;
            // If no opaque colour exists anywhere up the chain, Surface is used.
            using (var fill = new SolidBrush(ground.BackColor.A == 255 ? ground.BackColor : Surface))
                graphics.FillRectangle(fill, box.ClientRectangle);

            // Body-sized captions use the strong face so they read as headers.
            var captionFont = box.Font.SizeInPoints <= BodySize + 1.5f ? Strong : box.Font;

            // Stays 0 when there is no caption, so the hairline then spans the full width.
            int indent = 0;
            if (!string.IsNullOrEmpty(box.Text)) {
                // Measured with the same flags as the draw below so the hairline starts just past
                // the rendered text.
                var size = TextRenderer.MeasureText(graphics, box.Text, captionFont,
                    new Size(box.Width, int.MaxValue),
                    TextFormatFlags.NoPadding | TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis);
                // The caption sits at the top-left with no padding, clipped with an ellipsis to
                // the box width.
                TextRenderer.DrawText(graphics, box.Text, captionFont,
                    new Rectangle(0, 0, box.Width, size.Height),
                    box.Enabled ? Ink : InkMuted,
                    TextFormatFlags.NoPadding | TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis);
                // Example: a 60px-wide caption puts the hairline's left end at x = 68, leaving an
                // 8px gap.
                indent = size.Width + 8;
            }
            // A caption as wide as the box leaves no room for the rule, so none is drawn.
            if (indent < box.Width) {
                using (var rule = new SolidBrush(Hairline))
                    graphics.FillRectangle(rule, indent, box.Font.Height / 2, box.Width - indent, 1);
            }
        }

        static void styleGrid(DataGridView grid)
        {
            // Headers are drawn with the theme's colours instead of the visual styles.
            grid.BackgroundColor = Surface;
            // Only the 3D border is flattened; the other border styles are kept.
            if (grid.BorderStyle == BorderStyle.Fixed3D) grid.BorderStyle = BorderStyle.FixedSingle;
            grid.GridColor = Hairline;
            // Without this the header style colours below are ignored in favour of the
            // visual-style rendering.
            grid.EnableHeadersVisualStyles = false;
            grid.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single;
            grid.RowHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single;

            var header = grid.ColumnHeadersDefaultCellStyle;
            header.BackColor = Ground;
            header.ForeColor = InkSecondary;
            // Selection colours match the normal ones so selecting a column does not highlight its
            // header.
            header.SelectionBackColor = Ground;
            header.SelectionForeColor = InkSecondary;
            header.Font = Strong;

            var row = grid.RowHeadersDefaultCellStyle;
            row.BackColor = Ground;
            row.ForeColor = InkSecondary;
            row.SelectionBackColor = AccentDim;
            row.SelectionForeColor = Ink;
            // Translate leaves a non-legacy font unchanged and returns null for none, in which
            // case the data face is used.
            row.Font = Translate(row.Font, true) ?? Data;

            var cell = grid.DefaultCellStyle;
            cell.Font = Translate(cell.Font, true) ?? Data;
            cell.ForeColor = Ink;
            cell.SelectionBackColor = AccentDim;
            cell.SelectionForeColor = Ink;

            foreach (DataGridViewColumn column in grid.Columns)
                if (column.HasDefaultCellStyle && column.DefaultCellStyle.Font != null)
                    column.DefaultCellStyle.Font = Translate(column.DefaultCellStyle.Font, true);
        }

        /// <summary>
        /// Binds Escape to the form's Cancel or Close button, but only when exactly one visible button
        /// carries such a caption. The button keeps its own dialog result.
        /// </summary>
        static void setCancelButton(Form form)
        {
            // A designer-assigned CancelButton is never replaced.
            if (form.CancelButton != null) return;
            Button candidate = null;
            foreach (var button in buttons(form)) {
                // Hidden buttons are skipped, which is why Apply postpones this call until the
                // form is shown.
                if (!button.Visible || !s_cancelText.Contains(plainText(button))) continue;
                // A second matching button makes the choice ambiguous, so nothing is bound.
                if (candidate != null) return;
                candidate = button;
            }
            if (candidate == null) return;
            // Saved and restored around the CancelButton assignment so the button ends with the
            // DialogResult it had before.
            var result = candidate.DialogResult;
            form.CancelButton = candidate;
            candidate.DialogResult = result;
        }

        static IEnumerable<Button> buttons(Control root)
        {
            // Depth-first: each button is yielded before the buttons nested inside it, so buttons
            // inside panels and group boxes are found.
            foreach (Control control in root.Controls) {
                var button = control as Button;
                if (button != null) yield return button;
                foreach (var nested in buttons(control)) yield return nested;
            }
        }

        static string plainText(ButtonBase button)
        {
            // Strips mnemonic ampersands and spaces, so "&Cancel " matches "Cancel".
            return (button.Text ?? string.Empty).Replace("&", string.Empty).Trim();
        }

        // ---------------------------------------------------------------- buttons

        /// <summary>
        /// Paint state of one themed button, kept in a table keyed by the button itself.
        /// </summary>
        sealed class ButtonLook
        {
            /// <summary>
            /// Set on MouseEnter and cleared on MouseLeave.
            /// </summary>
            public bool Hover;
            /// <summary>
            /// Set only by the left mouse button; cleared on MouseUp or when the pointer leaves.
            /// </summary>
            public bool Down;
            /// <summary>
            /// Chooses the accent fill; paintButton also treats the form's AcceptButton as primary
            /// regardless of this flag.
            /// </summary>
            public bool Primary;
        }

        /// <summary>
        /// Takes over painting of a plain push button; calling it again on an already styled button
        /// can only raise Primary, never clear it.
        /// </summary>
        public static void StyleButton(Button button, bool primary)
        {
            ButtonLook existing;
            // Already styled: the flag is OR-ed in so an earlier primary marking survives later
            // restyles, and no handlers are added again.
            if (s_buttons.TryGetValue(button, out existing)) {
                existing.Primary |= primary;
                button.Invalidate();
                return;
            }

            // Only buttons with a plain background are taken over; any other button keeps its look.
            if (button.BackgroundImage != null || !isPlainBack(button)) return;
            // A system-drawn button would not raise the Paint event this painter relies on.
            if (button.FlatStyle == FlatStyle.System) button.FlatStyle = FlatStyle.Standard;

            // Primary comes from the argument or from a caption in the primary set such as "OK" or
            // "Save".
            var look = new ButtonLook { Primary = primary || s_primaryText.Contains(plainText(button)) };
            s_buttons.Add(button, look);

            // Each handler updates the shared look and invalidates, so paintButton reads the
            // current state on the next paint.
            button.MouseEnter += (s, e) => { look.Hover = true; button.Invalidate(); };
            button.MouseLeave += (s, e) => { look.Hover = false; look.Down = false; button.Invalidate(); };
            button.MouseDown += (s, e) => { if (e.Button == MouseButtons.Left) { look.Down = true; button.Invalidate(); } };
            button.MouseUp += (s, e) => { look.Down = false; button.Invalidate(); };
            // Focus changes repaint so the inner focus ring appears or disappears.
            button.GotFocus += (s, e) => button.Invalidate();
            button.LostFocus += (s, e) => button.Invalidate();
            button.Paint += paintButton;
            button.Invalidate();
        }

        /// <summary>
        /// Sets or clears the primary look of a button, styling it first if needed.
        /// </summary>
        public static void SetPrimary(Button button, bool primary)
        {
            // Unlike StyleButton, this can clear the primary look.
            ButtonLook look;
            if (!s_buttons.TryGetValue(button, out look)) {
                StyleButton(button, primary);
                // Buttons that StyleButton declined (background image or non-plain colour) are
                // left untouched.
                if (!s_buttons.TryGetValue(button, out look)) return;
            }
            look.Primary = primary;
            button.Invalidate();
        }

        /// <summary>
        /// Treats a button as plain when it matches its parent's background, a system face or
        /// window colour, white, or transparent.
        /// </summary>
        static bool isPlainBack(Button button)
        {
            var back = button.BackColor;
            // A button already on its parent's colour counts as plain, which covers buttons whose
            // grey was replaced by recolor.
            if (button.Parent != null && back == button.Parent.BackColor) return true;
            return back == SystemColors.Control || back == SystemColors.ControlLight ||
                   back == SystemColors.ControlLightLight || back == SystemColors.ButtonFace ||
                   back == SystemColors.Window || back.ToArgb() == Color.White.ToArgb() ||
                   back == Color.Transparent;
        }

        /// <summary>
        /// Starts at the parent, not the button, and returns the first fully opaque background up
        /// the chain, or Surface if there is none.
        /// </summary>
        static Color groundOf(Control control)
        {
            for (var probe = control.Parent; probe != null; probe = probe.Parent)
                if (probe.BackColor.A == 255) return probe.BackColor;
            return Surface;
        }

        static void paintButton(object sender, PaintEventArgs e)
        {
            // Paints the whole button surface: ground, rounded fill and border, focus ring, then
            // image and caption.
            var button = (Button)sender;
            ButtonLook look;
            // The handler ignores any button missing from the look table.
            if (!s_buttons.TryGetValue(button, out look)) return;

            var graphics = e.Graphics;
            // Clear to the ground behind the button so the rounded corners blend in.
            graphics.Clear(groundOf(button));

            // Primary also covers whatever button the form currently designates as AcceptButton,
            // checked at paint time.
            bool primary = look.Primary || ReferenceEquals(button.FindForm()?.AcceptButton, button);
            Color fill, line, ink;
            // Disabled buttons use greys only; primary ones keep a filled Well shape so they still
            // read as the main action.
            if (!button.Enabled) {
                fill = primary ? Well : Surface;
                line = primary ? Well : Hairline;
                ink = InkMuted;
            }
            else if (primary) {
                fill = look.Hover || look.Down ? AccentHover : Accent;
                line = fill;
                ink = Color.White;
            }
            else {
                fill = look.Down ? Pressed : (look.Hover ? Hover : Surface);
                line = Border;
                ink = Ink;
            }

            // One pixel is taken off each dimension so the 1px border drawn on the right and
            // bottom edges stays inside the control.
            var bounds = new Rectangle(0, 0, button.Width - 1, button.Height - 1);
            var mode = graphics.SmoothingMode;
            // Anti-aliasing smooths the rounded corners; the previous mode is restored before text
            // is drawn.
            graphics.SmoothingMode = SmoothingMode.AntiAlias;
            using (var path = RoundedRectangle(bounds, 4)) {
                using (var brush = new SolidBrush(fill)) graphics.FillPath(brush, path);
                using (var pen = new Pen(line)) graphics.DrawPath(pen, path);
            }
            if (button.Focused && button.Enabled) {
                // The ring is inset 2px with a 3px radius; it is white on the accent fill and a
                // thicker accent line on plain buttons.
                using (var path = RoundedRectangle(Rectangle.Inflate(bounds, -2, -2), 3))
                using (var pen = new Pen(primary ? Color.White : Accent, primary ? 1f : 1.5f))
                    graphics.DrawPath(pen, path);
            }
            graphics.SmoothingMode = mode;

            // A primary button at body size takes the strong face.
            var inner = Rectangle.Inflate(new Rectangle(Point.Empty, button.Size), -6, -2);
            // Only a button still using the shared body font is switched to the strong face;
            // custom fonts are kept.
            var font = primary && ReferenceEquals(button.Font, s_body) ? s_strong : button.Font;
            string text = button.Text ?? string.Empty;
            var flags = TextFormatFlags.EndEllipsis | TextFormatFlags.HidePrefix |
                        TextFormatFlags.SingleLine | TextFormatFlags.VerticalCenter;
            // HidePrefix hides mnemonic underlines while still consuming '&'; NoPrefix is added
            // when mnemonics are off, so '&' then shows literally.
            if (!button.UseMnemonic) flags |= TextFormatFlags.NoPrefix;
            // Only left alignments are honoured; every other TextAlign value centres the image and
            // text group.
            bool leftText = button.TextAlign == ContentAlignment.MiddleLeft ||
                            button.TextAlign == ContentAlignment.TopLeft ||
                            button.TextAlign == ContentAlignment.BottomLeft;
            // An ImageList image is used only when the index is within range, otherwise the button
            // has no image.
            var image = button.Image ?? (button.ImageList != null &&
                button.ImageIndex >= 0 && button.ImageIndex < button.ImageList.Images.Count
                ? button.ImageList.Images[button.ImageIndex] : null);

            // The image precedes the caption; both are centred together unless the text is left-aligned.
            // TextRenderer has no image overload, so the image is drawn by hand.
            var textSize = text.Length > 0 ? TextRenderer.MeasureText(graphics, text, font, inner.Size, flags) : Size.Empty;
            // Example: width 75 gives an inner width of 63 starting at x=6; a 30px caption with no
            // image gives start = 6 + (63 - 30) / 2 = 22.
            int gap = image != null && text.Length > 0 ? 6 : 0;
            int imageWidth = image == null ? 0 : image.Width;
            // Clamped to the inner width so an oversized group starts at the inner left edge
            // instead of left of it.
            int groupWidth = Math.Min(inner.Width, imageWidth + gap + textSize.Width);
            int start = leftText ? inner.Left + 2 : inner.Left + (inner.Width - groupWidth) / 2;

            if (image != null) {
                // The image is centred vertically on the full button height and drawn at its
                // natural size.
                int imageTop = (button.Height - image.Height) / 2;
                if (button.Enabled)
                    graphics.DrawImage(image, start, imageTop, image.Width, image.Height);
                else
                    ControlPaint.DrawImageDisabled(graphics, image, start, imageTop, fill);
                start += imageWidth + gap;
            }
            if (text.Length > 0) {
                // The text rectangle runs from after the image to the inner right edge; Max keeps
                // its width from going negative.
                var rect = new Rectangle(start, inner.Top, Math.Max(0, inner.Right - start), inner.Height);
                TextRenderer.DrawText(graphics, text, font, rect, ink, fill,
                    flags | TextFormatFlags.Default);
            }
        }

        /// <summary>
        /// Builds a closed rounded-corner outline; the radius is reduced to fit small rectangles.
        /// </summary>
        public static GraphicsPath RoundedRectangle(Rectangle r, int radius)
        {
            var path = new GraphicsPath();
            // Example: radius 4 on a 20x10 rectangle gives diameter min(8, 10) = 8; on a 20x6
            // rectangle it shrinks to 6.
            int diameter = Math.Min(radius * 2, Math.Min(r.Width, r.Height));
            // A zero or negative width or height gets a plain rectangle instead of arcs.
            if (diameter <= 0) { path.AddRectangle(r); return path; }

            // Arcs run clockwise from the top-left corner (starting at 180 degrees), so
            // CloseFigure joins them into one outline.
            path.AddArc(r.Left, r.Top, diameter, diameter, 180, 90);
            path.AddArc(r.Right - diameter, r.Top, diameter, diameter, 270, 90);
            path.AddArc(r.Right - diameter, r.Bottom - diameter, diameter, diameter, 0, 90);
            path.AddArc(r.Left, r.Bottom - diameter, diameter, diameter, 90, 90);
            path.CloseFigure();
            return path;
        }

        // ---------------------------------------------------------------- DWM caption colours
        //
        // Set through DWM window attributes; systems that do not support them leave the caption as it is.

        const int DWMWA_BORDER_COLOR = 34;
        /// <summary>
        /// These values follow the DWMWINDOWATTRIBUTE numbering used by dwmapi.
        /// </summary>
        const int DWMWA_CAPTION_COLOR = 35;
        const int DWMWA_TEXT_COLOR = 36;

        /// <summary>
        /// The returned HRESULT is ignored, so an unsupported attribute does not raise an error.
        /// </summary>
        [DllImport("dwmapi.dll")]
        extern static int DwmSetWindowAttribute(IntPtr hwnd, int attribute, ref int value, int size);

        /// <summary>
        /// Sets caption background, caption text and window border to Surface, Ink and Border; it
        /// needs a created handle, which Apply ensures.
        /// </summary>
        static void paintCaption(Form form)
        {
            try {
                // ToWin32 produces the COLORREF layout that the DWM colour attributes expect.
                int caption = ColorTranslator.ToWin32(Surface);
                int text = ColorTranslator.ToWin32(Ink);
                int border = ColorTranslator.ToWin32(Border);
                // Each attribute is set independently, so a failure of one does not prevent the
                // next call.
                DwmSetWindowAttribute(form.Handle, DWMWA_CAPTION_COLOR, ref caption, sizeof(int));
                DwmSetWindowAttribute(form.Handle, DWMWA_TEXT_COLOR, ref text, sizeof(int));
                DwmSetWindowAttribute(form.Handle, DWMWA_BORDER_COLOR, ref border, sizeof(int));
            }
            catch (DllNotFoundException) { }
            catch (EntryPointNotFoundException) { }
        }
    }
}
