using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Welvoro.Comm.Gui.UtilityControls;
using DpiUnits = Welvoro.Comm.Gui.DpiUnits;

namespace Welvoro.CoolSim.Forms.Views
{
    using Graphics = System.Drawing.Graphics;
    /// <summary>
    /// Every keyboard shortcut in the program, laid out in the way the keys are held:
    /// the key in a box and what it does after it. Ctrl+H opens it and closes it.
    /// </summary>
    public class KeyboardShortcutsView : Form
    {
        // The list as a structure, so the columns can be arranged below without
        // restating the text. The arrangement never changes what a key means;
        // the keys are handled in their own views, not from here.

        private sealed class Row
        {
            public string Label;
            public string[] Keys;
            public Row(string label, params string[] keys)
            {
                Label = label;
                Keys = keys;
            }
        }

        private sealed class Section
        {
            public string Title;
            public Row[] Rows;
            public Section(string title, params Row[] rows)
            {
                Title = title;
                Rows = rows;
            }
        }

        private static readonly Section s_file = new Section("File",
            new Row("New project", "[Ctrl]", "[N]"),
            new Row("Open project", "[Ctrl]", "[O]"),
            new Row("Save", "[Ctrl]", "[S]"));

        private static readonly Section s_edit = new Section("Edit",
            new Row("Undo", "[Ctrl]", "[Z]"),
            new Row("Redo", "[Ctrl]", "[Y]"),
            new Row("Copy", "[Ctrl]", "[C]"),
            new Row("Paste", "[Ctrl]", "[V]"),
            new Row("Duplicate", "[Ctrl]", "[D]"),
            new Row("Delete", "[Delete]"),
            new Row("Group", "[Ctrl]", "[G]"),
            new Row("Ungroup", "[Ctrl]", "[U]"));

        private static readonly Section s_view = new Section("View",
            new Row("Model tree", "[Ctrl]", "[T]"),
            new Row("Keyboard shortcuts", "[Ctrl]", "[H]"));

        private static readonly Section s_mouse = new Section("Mouse in the 3D view",
            new Row("Select", "click"),
            new Row("Select several", "[Ctrl]", "drag a box"),
            new Row("Move a selected object", "drag it"),
            new Row("Rotate the view", "left drag"),
            new Row("Pan", "right or middle drag"),
            new Row("Zoom at the cursor", "wheel"),
            new Row("Zoom", "left + right drag"),
            new Row("Zoom to a box", "[Shift]", "drag a box"));

        private static readonly Section s_tree = new Section("Model tree",
            new Row("Find", "[Ctrl]", "[F]"),
            new Row("Clear the find, then close", "[Esc]"),
            new Row("Open the editor", "[Enter]"),
            new Row("Open or close a group", "[←]", "[→]"),
            new Row("Select", "[Space]"),
            new Row("Add to or take from the selection", "[Ctrl]", "[Space]"),
            new Row("Select all", "[Ctrl]", "[A]"));

        private static readonly Section s_rackBuilder = new Section("Rack Builder",
            new Row("Pick everything", "[Ctrl]", "[A]"),
            new Row("Move the pick a slot", "[↑]", "[↓]"),
            new Row("Move the pick to the next rack", "[←]", "[→]"),
            new Row("Remove the pick", "[Delete]"),
            new Row("Edit the pick", "[Enter]"),
            new Row("Back to the drawing from a box", "[Enter]"),
            new Row("Drop the pick, then cancel", "[Esc]"),
            new Row("OK", "[Ctrl]", "[Enter]"));

        private static readonly Section s_library = new Section("Library",
            new Row("Clear the search", "[Esc]"),
            new Row("From the search to the list", "[↓]"),
            new Row("Remove a part from your library", "[Delete]"));

        // The column layouts that are allowed: two columns, and three for a screen
        // too low for two. The first one that fits the usable part of the screen
        // is used, and the last one when none does.
        private static readonly Section[][][] s_arrangements = new Section[][][]
        {
            new Section[][]
            {
                new Section[] { s_file, s_edit, s_view, s_mouse },
                new Section[] { s_tree, s_rackBuilder, s_library },
            },
            new Section[][]
            {
                new Section[] { s_file, s_edit, s_view },
                new Section[] { s_mouse, s_tree },
                new Section[] { s_rackBuilder, s_library },
            },
        };

        /// <summary>How many columns the sections fall into.</summary>
        public int ColumnCount { get { return m_columns.Length; } }

        private const string c_note =
            "The File, Edit and View keys work while the 3D view or the model tree has the keyboard: "
            + "if one does nothing, click in the 3D view first. In the flat Top, Front and side views, "
            + "left drag pans instead of rotating.";

        /// <summary>The list that is open, or null.</summary>
        public static KeyboardShortcutsView Current { get { return s_open; } }

        /// <summary>Opens the list, or closes it if it is open.</summary>
        public static void Toggle(Form owner)
        {
            // A second Ctrl+H closes the open list instead of opening a second copy; at most one
            // view is ever held in s_open.
            if (s_open != null)
            {
                s_open.Close();
                return;
            }

            KeyboardShortcutsView view = new KeyboardShortcutsView();
            s_open = view;
            // The handler clears the static only when it still points at this view, so a view that
            // closes late cannot wipe out a newer one that has already been opened.
            view.FormClosed += delegate(object a, FormClosedEventArgs b)
            {
                if (s_open == view) s_open = null;
            };
            view.Show(owner);
        }

        private Section[][] m_columns = s_arrangements[0];

        public KeyboardShortcutsView()
        {
            SuspendLayout();

            // Designed at 96 DPI; every length in layout passes through DpiUnits.Px, so
            // it scales with the monitor.
            AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            AutoScaleMode = AutoScaleMode.Dpi;
            Name = "KeyboardShortcutsView";
            Text = "Keyboard Shortcuts";

            Font = DaylightTheme.Body;
            BackColor = DaylightTheme.Surface;
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowIcon = false;
            ShowInTaskbar = false;
            // KeyPreview lets Ctrl+H reach the form even while the Close button has the focus.
            KeyPreview = true;
            DoubleBuffered = true;

            m_footer = new DialogFooter { Name = "footer" };

            Label hint = new Label
            {
                Name = "hint",
                AutoSize = true,
                Text = "Ctrl+H opens and closes this list.",
                ForeColor = DaylightTheme.InkMuted,
                BackColor = DaylightTheme.Ground,
            };
            m_footer.SetLeft(hint);

            m_close = new Button
            {
                Name = "closeButton",
                Text = "Close",
                UseVisualStyleBackColor = false,
            };
            m_close.Click += delegate(object sender, System.EventArgs e) { Close(); };
            m_footer.Add(m_close);
            m_footer.Arrange(new Button[] { m_close }, this);

            Controls.Add(m_footer);
            ResumeLayout(false);
        }

        // It is opened from the keyboard of the window it came from, like the model tree.
        protected override bool ShowWithoutActivation { get { return true; } }

        protected override void OnLoad(System.EventArgs e)
        {
            // The theme is applied before the layout is measured, so the sizes are taken from the
            // final fonts.
            DaylightTheme.Apply(this);
            base.OnLoad(e);

            // The whole list must be no taller than the usable part of the screen
            // it opens on. If it is, the next arrangement is taken.
            int allowed = Screen.FromControl(Owner != null ? Owner : (Control)this).WorkingArea.Height
                - (Height - ClientSize.Height);
            Size content = Size.Empty;
            foreach (Section[][] arrangement in s_arrangements)
            {
                m_columns = arrangement;
                content = layout(null);
                // Arrangements are tried in order, so two columns win whenever they fit; if none
                // fits, the loop leaves the last arrangement and its size in place, and the window
                // is sized to it even though it runs past the screen.
                if (content.Height + m_footer.Height <= allowed) break;
            }
            ClientSize = new Size(content.Width, content.Height + m_footer.Height);

            // Placement happens after ClientSize is set, so it works with the final size.
            DialogPlacement.Place(this, true);
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            // This is checked on key down: the key up of the Ctrl+H press that opened the list in
            // the owner window comes to the list where it takes the keyboard (as under Mono), and
            // must not close it again right away.
            if (e.Control && e.KeyCode == Keys.H)
            {
                Close();
                return;
            }

            base.OnKeyDown(e);
        }

        protected override void OnPaint(System.Windows.Forms.PaintEventArgs e)
        {
            base.OnPaint(e);
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;
            layout(e.Graphics);
        }

        /// <summary>
        /// The same walk the keys are measured and then drawn with, so the two can
        /// only agree. Returns the size of the list itself, not of the footer.
        /// </summary>
        private Size layout(Graphics g)
        {
            int pad = TextRenderer.MeasureText("M", Font).Height;
            int gap = DpiUnits.Px(this, 20);
            // A row is 9/5 of a text line high; with a 15-pixel line that is 27 pixels, in
            // whole-pixel integer arithmetic.
            int rowHeight = pad * 9 / 5;
            int columnGap = DpiUnits.Px(this, 40);
            int between = DpiUnits.Px(this, 24);
            int capPad = DpiUnits.Px(this, 5);
            int capGap = DpiUnits.Px(this, 4);

            // Measured, not guessed: the label column is the width of its longest
            // label, and the keys are as wide as they really are in this font.
            Font heading = DaylightTheme.Strong;
            int[] labelWidth = new int[m_columns.Length];
            int[] keyWidth = new int[m_columns.Length];
            for (int c = 0; c < m_columns.Length; c++)
            {
                foreach (Section section in m_columns[c])
                {
                    labelWidth[c] = Math.Max(labelWidth[c], TextRenderer.MeasureText(section.Title, heading).Width);
                    foreach (Row row in section.Rows)
                    {
                        labelWidth[c] = Math.Max(labelWidth[c], TextRenderer.MeasureText(row.Label, Font).Width);
                        // Measuring passes a null graphics surface, so the caps are sized by the
                        // same walk that draws them and the two widths cannot drift apart.
                        keyWidth[c] = Math.Max(keyWidth[c], drawKeys(null, row.Keys, 0, 0, rowHeight, capPad, capGap));
                    }
                }
            }

            int left = gap;
            int height = 0;
            for (int c = 0; c < m_columns.Length; c++)
            {
                int span = labelWidth[c] + between + keyWidth[c];
                int top = gap;
                foreach (Section section in m_columns[c])
                {
                    // The spacing of one text line goes between sections but not above the first
                    // one, because top is still gap only before the first section.
                    if (top > gap) top += pad;

                    drawText(g, section.Title, heading, DaylightTheme.Ink, left, top, rowHeight);
                    top += rowHeight;

                    foreach (Row row in section.Rows)
                    {
                        if (g != null)
                        {
                            using (Pen line = new Pen(DaylightTheme.Hairline))
                            {
                                g.DrawLine(line, left, top, left + span, top);
                            }
                        }
                        drawText(g, row.Label, Font, DaylightTheme.Ink, left, top, rowHeight);
                        // Keys are measured first and then drawn from left + span - width, so
                        // every row's caps end at the right edge of the column, whatever the label
                        // width is.
                        int keysWidth = drawKeys(null, row.Keys, 0, 0, rowHeight, capPad, capGap);
                        drawKeys(g, row.Keys, left + span - keysWidth, top, rowHeight, capPad, capGap);
                        top += rowHeight;
                    }
                }
                height = Math.Max(height, top);
                left += span + columnGap;
            }

            // The loop adds a column gap after every column, so the last one is taken back out and
            // replaced by the outer margin. Two columns of span 300 and 250 give 20 + 300 + 40 +
            // 250 + 20 = 630.
            int width = left - columnGap + gap;

            // The note goes in under the tallest column, full width, wrapped to the
            // width of the columns. It brings its own height.
            Rectangle note = new Rectangle(gap, height + pad, width - 2 * gap, 0);
            Size measured = TextRenderer.MeasureText(c_note, Font, new Size(note.Width, int.MaxValue),
                TextFormatFlags.WordBreak | TextFormatFlags.NoPadding);
            note.Height = measured.Height;

            if (g != null)
            {
                TextRenderer.DrawText(g, c_note, Font, note, DaylightTheme.InkSecondary,
                    TextFormatFlags.WordBreak | TextFormatFlags.NoPadding);
            }

            // The size covers the note and the bottom margin but not the footer, which OnLoad adds
            // separately.
            return new Size(width, note.Bottom + gap);
        }

        /// <summary>
        /// Caps in order with a gap between them, starting at x. Returns the width.
        /// Drawn when a graphics surface is given, only measured when it is not.
        /// </summary>
        private int drawKeys(Graphics g, string[] keys, int x, int y, int rowHeight, int capPad, int capGap)
        {
            int total = 0;
            int[] widths = new int[keys.Length];
            for (int t = 0; t < keys.Length; t++)
            {
                widths[t] = tokenWidth(keys[t], capPad);
                total += widths[t] + (t > 0 ? capGap : 0);
            }
            if (g == null) return total;

            for (int t = 0; t < keys.Length; t++)
            {
                string key = keys[t];
                if (isCap(key))
                {
                    // The brackets only mark a token as a cap; they are stripped here and never
                    // drawn.
                    string text = key.Substring(1, key.Length - 2);
                    int capHeight = capHeightFor(capPad);
                    Rectangle cap = new Rectangle(x, y + (rowHeight - capHeight) / 2, widths[t], capHeight);
                    drawCap(g, cap);
                    TextRenderer.DrawText(g, text, DaylightTheme.Mono, cap, DaylightTheme.Ink,
                        TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.NoPadding);
                }
                else
                {
                    drawText(g, key, Font, DaylightTheme.InkSecondary, x, y, rowHeight);
                }
                x += widths[t] + capGap;
            }

            return total;
        }

        private int tokenWidth(string token, int capPad)
        {
            if (!isCap(token)) return TextRenderer.MeasureText(token, Font, Size.Empty, TextFormatFlags.NoPadding).Width;

            Size text = TextRenderer.MeasureText(token.Substring(1, token.Length - 2), DaylightTheme.Mono,
                Size.Empty, TextFormatFlags.NoPadding);
            // A cap is never narrower than it is tall, so one-letter keys come out square while
            // longer names grow with their text.
            return Math.Max(text.Width + 2 * capPad, capHeightFor(capPad));
        }

        /// <summary>The height of a cap: one line of the key font and its padding.</summary>
        private static int capHeightFor(int capPad)
        {
            // The cap height adds capPad only once, while tokenWidth pads the width on both sides.
            return TextRenderer.MeasureText("M", DaylightTheme.Mono, Size.Empty, TextFormatFlags.NoPadding).Height + capPad;
        }

        private static bool isCap(string token)
        {
            // Any token not wrapped in square brackets, such as "drag a box", is drawn as plain
            // secondary text with no cap.
            return token.StartsWith("[") && token.EndsWith("]");
        }

        private static void drawText(Graphics g, string text, Font font, Color color, int x, int y, int rowHeight)
        {
            if (g == null) return;

            // The wide rectangle stops the label from being cut off; only its height is used, to
            // centre the text in the row.
            TextRenderer.DrawText(g, text, font, new Rectangle(x, y, 10000, rowHeight), color,
                TextFormatFlags.SingleLine | TextFormatFlags.VerticalCenter | TextFormatFlags.NoPadding);
        }

        private void drawCap(Graphics g, Rectangle r)
        {
            using (GraphicsPath path = DaylightTheme.RoundedRectangle(
                new Rectangle(r.X, r.Y, r.Width - 1, r.Height - 1), DpiUnits.Px(this, 4)))
            using (SolidBrush wash = new SolidBrush(DaylightTheme.Ground))
            using (Pen edge = new Pen(DaylightTheme.Border))
            {
                g.FillPath(wash, path);
                g.DrawPath(edge, path);
            }
        }

        private static KeyboardShortcutsView s_open;
        private readonly DialogFooter m_footer;
        private readonly Button m_close;
    }
}
