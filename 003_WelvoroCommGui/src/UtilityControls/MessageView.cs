using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UtilityControls
{
    /// <summary>
    /// The message body, drawn directly: the symbol at the start of the
    /// first line, then an optional heading and the body text flowed
    /// beside it.
    /// </summary>
    public sealed class MessageView : Control
    {
        private const int Pad = 20;
        private const int IconSize = 32;
        private const int IconGap = 14;

        /// <summary>Space between the heading and the line under it.</summary>
        private const int HeadingGap = 6;

        // Bounds for the text width; a single long word may widen the text
        // up to MaxTextForLongWords.
        private const int MinText = 220;
        private const int MaxText = 400;
        private const int MaxTextForLongWords = 600;
        private const TextFormatFlags Flags =
            TextFormatFlags.NoPrefix | TextFormatFlags.TextBoxControl |
            TextFormatFlags.WordBreak | TextFormatFlags.NoPadding;

        private static Font s_heading;

        private MessageIcon m_icon = MessageIcon.None;

        private string m_heading = String.Empty;
        private string m_body = String.Empty;

        public MessageIcon Icon
        {
            get { return m_icon; }
            set
            {
                m_icon = value;
                Invalidate();
            }
        }

        /// <summary>The heading, exactly as shown, or empty when there is none.</summary>
        public string Heading
        {
            get { return m_heading; }
        }

        /// <summary>The body, exactly as shown.</summary>
        public string Body
        {
            get { return m_body; }
        }

        /// <summary>
        /// Setting the text splits it into a heading and a body (see Split).
        /// </summary>
        public override string Text
        {
            get { return base.Text; }
            set
            {
                base.Text = value;
                Split(value, out m_heading, out m_body);
                Invalidate();
            }
        }

        /// <summary>The heading font: the theme's strong face at 9.75 points.</summary>
        private static Font HeadingFont
        {
            get
            {
                // Created once and shared by every instance, never disposed; it follows the
                // theme's strong font as it stood at first use.
                if (s_heading == null)
                {
                    Font strong = DaylightTheme.Strong;
                    s_heading = new Font(strong.FontFamily, 9.75f, strong.Style, GraphicsUnit.Point);
                }
                return s_heading;
            }
        }

        public MessageView()
        {
            SetStyle(ControlStyles.UserPaint | ControlStyles.ResizeRedraw |
                     ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);
            SetStyle(ControlStyles.Selectable, false);
            BackColor = DaylightTheme.Surface;
            ForeColor = DaylightTheme.Ink;
            Font = DaylightTheme.Body;
        }

        /// <summary>
        /// Splits a message into a heading and the rest. The first line is
        /// used as the heading whenever any further text remains; the
        /// remaining lines are trimmed, and blank lines between them become a
        /// single paragraph break. A single line is the body alone.
        /// </summary>
        public static void Split(string text, out string heading, out string body)
        {
            // Line endings are normalised first so "\r\n", a lone "\r" and "\n" all split the same
            // way; the outer Trim drops leading and trailing blank lines, so an empty or null text
            // gives one empty line and both outputs come out empty.
            string[] lines = (text ?? String.Empty).Replace("\r\n", "\n").Replace('\r', '\n').Trim().Split('\n');

            System.Text.StringBuilder paragraph = new System.Text.StringBuilder();
            bool blank = false;
            // Starts at 1: line 0 is the candidate heading, decided only after the rest is known.
            for (int i = 1; i < lines.Length; i++)
            {
                string line = lines[i].Trim();
                if (line.Length == 0)
                {
                    // A blank line counts only once some text has been kept, so blank lines right
                    // after the heading never open the body with a break, and a run of blanks
                    // still gives one break.
                    blank = paragraph.Length > 0;
                    continue;
                }

                if (paragraph.Length > 0)
                    paragraph.Append(blank ? "\n\n" : "\n");
                paragraph.Append(line);
                blank = false;
            }

            string first = lines[0].Trim();
            // With nothing after the first line, that line is the body and there is no heading;
            // "Saved\n\n" therefore has no heading, while "Saved\nAll done" has heading "Saved"
            // and body "All done".
            if (paragraph.Length == 0)
            {
                heading = String.Empty;
                body = first;
            }
            else
            {
                heading = first;
                body = paragraph.ToString();
            }
        }

        /// <summary>
        /// The message as it travels on the clipboard: heading above body, a
        /// blank line between them. Paragraph breaks follow the platform's
        /// line convention so the copy reads the way it paints.
        /// </summary>
        public string CopyText
        {
            get
            {
                if (m_heading.Length == 0)
                    return m_body;

                // Only the body holds "\n" breaks, since Split keeps the heading to one line, so
                // only the body needs converting.
                return m_heading + Environment.NewLine + Environment.NewLine
                     + m_body.Replace("\n", Environment.NewLine);
            }
        }

        /// <summary>
        /// Logical sizes are given at 96 DPI and scaled to this control's device units, so at 144
        /// DPI px(20) is 30.
        /// </summary>
        private int px(int logical)
        {
            return DpiUnits.Px(this, logical);
        }

        private int textWidth()
        {
            int natural = 0, longest = 0;
            measureLines(m_heading, HeadingFont, ref natural, ref longest);
            measureLines(m_body, Font, ref natural, ref longest);

            // The width is the widest line kept between MinText and MaxText, raised to the longest
            // single word capped at MaxTextForLongWords. At 96 DPI: widest line 500 and longest
            // word 150 gives 400; widest line 100 gives 220; a 520 wide word gives 520.
            return Math.Max(Math.Max(px(MinText), Math.Min(px(MaxText), natural)),
                            Math.Min(px(MaxTextForLongWords), longest));
        }

        /// <summary>
        /// Tracks the widest line and the widest unbreakable word separately: a
        /// word longer than MaxText widens the text, up to MaxTextForLongWords,
        /// rather than being chopped mid-word.
        /// </summary>
        private static void measureLines(string text, Font font, ref int natural, ref int longest)
        {
            // An empty text contributes nothing, leaving natural and longest as they were.
            if (text.Length == 0) return;
            const TextFormatFlags f = TextFormatFlags.NoPrefix | TextFormatFlags.SingleLine | TextFormatFlags.NoPadding;
            foreach (string line in text.Split('\n'))
            {
                natural = Math.Max(natural, TextRenderer.MeasureText(line, font, Size.Empty, f).Width);
                // Words are split on spaces only, so a run without spaces, such as a path, is
                // measured as one word.
                foreach (string word in line.Split(' '))
                    longest = Math.Max(longest, TextRenderer.MeasureText(word, font, Size.Empty, f).Width);
            }
        }

        /// <summary>
        /// The body's ink: secondary under a heading, primary when the body
        /// is the entire message.
        /// </summary>
        private Color bodyColor
        {
            get { return m_heading.Length > 0 ? DaylightTheme.InkSecondary : DaylightTheme.Ink; }
        }

        private int iconSpace
        {
            get { return m_icon == MessageIcon.None ? 0 : px(IconSize) + px(IconGap); }
        }

        /// <summary>Icon, heading and body rectangles, from the top inset.</summary>
        private void layout(int width, out Rectangle icon, out Rectangle heading, out Rectangle body)
        {
            int inset = px(Pad);
            int textLeft = inset + iconSpace;
            // Kept at least 1 so the measuring below always has a positive width, even when the
            // control is narrower than its insets.
            int textWidth = Math.Max(1, width - textLeft - inset);
            int iconEdge = px(IconSize);

            int headTop = inset;
            if (m_icon != MessageIcon.None)
            {
                // The first line of text is centred against the icon.
                Font lead = m_heading.Length > 0 ? HeadingFont : Font;
                // With the values shown, a lead line of 20 px beside a 32 px icon starts 6 px
                // below the inset; a line taller than the icon starts at the inset rather than
                // above it.
                headTop = inset + Math.Max(0, (iconEdge - lead.Height) / 2);
            }
            icon = new Rectangle(inset, inset, iconEdge, iconEdge);

            int top = headTop;
            heading = Rectangle.Empty;
            if (m_heading.Length > 0)
            {
                // Measured at the same width and flags used for drawing, so the wrapped height
                // matches what is painted.
                int h = TextRenderer.MeasureText(m_heading, HeadingFont, new Size(textWidth, Int32.MaxValue), Flags).Height;
                heading = new Rectangle(textLeft, top, textWidth, h);
                top += h + px(HeadingGap);
            }

            int bodyHeight = m_body.Length == 0 ? 0
                           : TextRenderer.MeasureText(m_body, Font, new Size(textWidth, Int32.MaxValue), Flags).Height;
            body = new Rectangle(textLeft, top, textWidth, bodyHeight);
        }

        /// <summary>
        /// The size this message is asking for: the text flowed at its
        /// preferred width, with the insets around it. The caller sizes its
        /// dialog to it.
        /// </summary>
        public Size PreferredClientSize()
        {
            int inset = px(Pad);
            // The width is chosen first and the layout is then run at that width, so the height
            // reflects the text wrapped at that same width.
            int width = inset + iconSpace + textWidth() + inset;

            Rectangle icon, heading, body;
            layout(width, out icon, out heading, out body);
            // The heading has no rectangle when empty, and an empty body has zero height, so
            // Bottom still gives the lowest edge in use.
            int height = Math.Max(body.Bottom, heading.Bottom);
            if (m_icon != MessageIcon.None)
                height = Math.Max(height, icon.Bottom);

            return new Size(width, height + inset);
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            g.Clear(BackColor);

            Rectangle icon, heading, body;
            // Laid out at the actual width, which may differ from the preferred one; the text then
            // rewraps to fit.
            layout(Width, out icon, out heading, out body);

            if (m_icon != MessageIcon.None)
                DrawIcon(g, m_icon, icon);

            if (m_heading.Length > 0)
                TextRenderer.DrawText(g, m_heading, HeadingFont, heading, DaylightTheme.Ink, BackColor, Flags);

            if (m_body.Length > 0)
                TextRenderer.DrawText(g, m_body, Font, body, bodyColor, BackColor, Flags);
        }

        /// <summary>
        /// The colour of a message kind's symbol: warning, danger and success
        /// have their own; everything else uses the accent. Each glyph is its
        /// own shape, so the colour is reinforcement.
        /// </summary>
        public static Color IconColor(MessageIcon icon)
        {
            switch (icon)
            {
                case MessageIcon.Warning: return DaylightTheme.Warning;
                case MessageIcon.Error: return DaylightTheme.Danger;
                case MessageIcon.Success: return DaylightTheme.Success;
                default: return DaylightTheme.Accent;
            }
        }

        /// <summary>
        /// Draws a glyph filling the given square: a white mark on a coloured
        /// disc, or on a rounded triangle for warnings. Shared with the
        /// status banner, which draws it in a smaller square.
        /// </summary>
        public static void DrawIcon(Graphics graphics, MessageIcon icon, Rectangle r)
        {
            // The caller's smoothing mode is put back at the end, since the banner shares this
            // method and sets its own mode.
            SmoothingMode previous = graphics.SmoothingMode;
            graphics.SmoothingMode = SmoothingMode.AntiAlias;

            // The drawing is laid out in a 32 unit square and scaled to the
            // square it is given.
            float unit = r.Width / 32f;
            float center = r.Left + r.Width / 2f;

            Color disc;
            switch (icon)
            {
                // Warnings stand on a triangle with rounded corners.
                case MessageIcon.Warning:
                    {
                        using (SolidBrush brush = new SolidBrush(IconColor(icon)))
                        using (GraphicsPath path = roundedTriangle(r, 3f * unit))
                            graphics.FillPath(brush, path);
                        break;
                    }
                default:
                    disc = IconColor(icon);
                    using (SolidBrush brush = new SolidBrush(disc))
                        graphics.FillEllipse(brush, r.Left, r.Top, r.Width - 1, r.Height - 1);
                    break;
            }

            using (Pen pen = new Pen(Color.White, 3f * unit)
            {
                StartCap = LineCap.Round,
                EndCap = LineCap.Round,
                LineJoin = LineJoin.Round
            })
            using (SolidBrush ink = new SolidBrush(Color.White))
            {
                float dot = 3.6f * unit;

                // None falls through both switches: the accent disc is drawn with no mark on it.
                switch (icon)
                {
                    case MessageIcon.Warning:
                        graphics.DrawLine(pen, center, r.Top + 12 * unit, center, r.Top + 20 * unit);
                        graphics.FillEllipse(ink, center - dot / 2, r.Top + 24 * unit - dot / 2, dot, dot);
                        break;

                    case MessageIcon.Error:
                        graphics.DrawLine(pen, r.Left + 11 * unit, r.Top + 11 * unit, r.Left + 21 * unit, r.Top + 21 * unit);
                        graphics.DrawLine(pen, r.Left + 21 * unit, r.Top + 11 * unit, r.Left + 11 * unit, r.Top + 21 * unit);
                        break;

                    case MessageIcon.Info:
                        graphics.FillEllipse(ink, center - dot / 2, r.Top + 9.5f * unit - dot / 2, dot, dot);
                        graphics.DrawLine(pen, center, r.Top + 15 * unit, center, r.Top + 23 * unit);
                        break;

                    case MessageIcon.Success:
                        graphics.DrawLines(pen, new PointF[]
                        {
                            new PointF(r.Left + 10 * unit, r.Top + 16.5f * unit),
                            new PointF(r.Left + 14.5f * unit, r.Top + 21 * unit),
                            new PointF(r.Left + 22 * unit, r.Top + 12 * unit)
                        });
                        break;

                    case MessageIcon.Question:
                        using (GraphicsPath path = new GraphicsPath())
                        {
                            // The arc opens at 200 degrees and runs 250 degrees clockwise, making
                            // the hook of the question mark that the following line carries down
                            // to the stem.
                            path.AddArc(center - 5 * unit, r.Top + 8 * unit, 10 * unit, 9 * unit, 200, 250);
                            path.AddLine(center + 1.2f * unit, r.Top + 17.2f * unit, center, r.Top + 19.5f * unit);
                            graphics.DrawPath(pen, path);
                            graphics.FillEllipse(ink, center - dot / 2, r.Top + 24 * unit - dot / 2, dot, dot);
                        }
                        break;
                }
            }

            graphics.SmoothingMode = previous;
        }

        /// <summary>
        /// A triangle whose corners are replaced by short curves, so the
        /// shape keeps its edges but no corner is sharp.
        /// </summary>
        private static GraphicsPath roundedTriangle(Rectangle r, float radius)
        {
            // Points are pulled 1 px in at the sides and 3 px up from the bottom so the rounded
            // shape and its antialiasing stay inside r.
            PointF apex = new PointF(r.Left + r.Width / 2f, r.Top + 1);
            PointF right = new PointF(r.Right - 1f, r.Bottom - 3);
            PointF left = new PointF(r.Left + 1, r.Bottom - 3);

            GraphicsPath path = new GraphicsPath();
            PointF[] pts = { apex, right, left };
            for (int i = 0; i < 3; i++)
            {
                // Each corner becomes a bezier from a point on the edge before
                // it to a point on the edge after it, with the corner itself
                // as both control points.
                PointF corner = pts[i];
                // With the points in order, (i + 2) % 3 is the previous corner and (i + 1) % 3 the
                // next, wrapping round the three corners.
                PointF before = pts[(i + 2) % 3];
                PointF after = pts[(i + 1) % 3];
                PointF fromBefore = toward(corner, before, radius);
                PointF towardAfter = toward(corner, after, radius);
                path.AddBezier(fromBefore, corner, corner, towardAfter);
            }
            // Closing the figure adds the straight edge between the end of each curve and the
            // start of the next.
            path.CloseFigure();
            return path;
        }

        private static PointF toward(PointF from, PointF to, float distance)
        {
            float dx = to.X - from.X, dy = to.Y - from.Y;
            float length = (float)Math.Sqrt(dx * dx + dy * dy);
            // A zero-length segment would divide by zero; this is never hit while the three
            // corners of the triangle are distinct.
            return new PointF(from.X + dx / length * distance, from.Y + dy / length * distance);
        }
    }
}
