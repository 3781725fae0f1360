/*
 * Paints a job's stages as a column-headed grid with no child controls: a row of uppercased
 * segment names, then for each row a name, a bar of weighted cells, a right-aligned status and a
 * wrapped caption. Set copies the rows, builds the accessible description and decides whether the
 * animation timer runs. PreferredHeight and OnPaint share rowHeight, so the height a caller lays
 * out matches what is drawn. While a row has a Running cell and the control is visible, the timer
 * repaints every 50 ms, and each repaint shifts the stripes on running cells by the clock.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Welvoro.Comm.Gui.UtilityControls;
using DpiUnits = Welvoro.Comm.Gui.DpiUnits;

namespace Welvoro.CoolSim.Forms.Views
{
    using Graphics = System.Drawing.Graphics;
    /// <summary>
    /// A vertical record of a job's stages; all paint, no controls.
    /// </summary>
    public sealed class JobStageList : Control
    {
        /// <summary>
        /// Relative widths of the five bar cells; edges splits the bar in these proportions, so the
        /// middle cell gets 4 of 10.2 parts.
        /// </summary>
        private static readonly float[] s_weights = new float[] { 1.6f, 1.6f, 4f, 1.4f, 1.6f };

        private const int NameWidth = 96;
        private const int StatusWidth = 108;
        private const int ColumnGap = 12;
        private const int BarHeight = 14;
        private const int SegmentGap = 2;
        private const int Radius = 2;
        private const int ScaleGap = 4;
        private const int CaptionGap = 2;
        private const int RowGap = 12;
        private const int Stripe = 17;

        /// <summary>
        /// Captions wrap at word boundaries; NoPrefix keeps an ampersand from being read as a
        /// mnemonic.
        /// </summary>
        private const TextFormatFlags CaptionFlags = TextFormatFlags.NoPrefix | TextFormatFlags.TextBoxControl | TextFormatFlags.WordBreak;
        /// <summary>
        /// Names, headings and status stay on one vertically centred line and end in an ellipsis
        /// when they do not fit.
        /// </summary>
        private const TextFormatFlags OneLine = TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix | TextFormatFlags.SingleLine | TextFormatFlags.VerticalCenter;

        /// <summary>
        /// Only invalidates; the actual motion comes from drawSegment reading the clock on each
        /// paint.
        /// </summary>
        private readonly Timer m_move;
        private readonly Font m_name;
        private readonly Font m_caption;
        private readonly Font m_status;
        /// <summary>
        /// Starts empty so painting and measuring work before Set is first called.
        /// </summary>
        private StageRow[] m_rows = new StageRow[0];
        private string m_title;

        public JobStageList()
        {
            // Double buffering keeps the 50 ms repaints of running stripes from flickering;
            // ResizeRedraw repaints the whole control because the cell edges depend on its width.
            SetStyle(ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);
            SetStyle(ControlStyles.Selectable, false);
            TabStop = false;
            Font = DaylightTheme.Body;
            AccessibleRole = AccessibleRole.List;
            AccessibleName = "Job stages";
            // These three fonts are created here, so Dispose must release them; the theme fonts
            // used directly are not disposed here.
            m_name = new Font(DaylightTheme.Strong.FontFamily, 9.75F, FontStyle.Regular, GraphicsUnit.Point);
            m_caption = new Font(DaylightTheme.Body.FontFamily, 9F, FontStyle.Regular, GraphicsUnit.Point);
            m_status = new Font(DaylightTheme.Data.FontFamily, 9F, FontStyle.Regular, GraphicsUnit.Point);
            m_move = new Timer { Interval = 50 };
            m_move.Tick += delegate { Invalidate(); };
        }

        /// <summary>The job's stage rows; <paramref name="title"></paramref> names the rows that have no name of their own.</summary>
        public void Set(IList<StageRow> rows, string title)
        {
            // Copies the list, so a later change to the caller's list does not change which rows
            // are shown.
            m_rows = new List<StageRow>(rows).ToArray();
            m_title = title;
            string[] parts = new string[m_rows.Length];
            for (int n = 0; n < m_rows.Length; n++)
            {
                StageRow row = m_rows[n];
                List<string> pieces = new List<string>();
                // Empty pieces are dropped: a row named Build with an empty state word, caption
                // copying and status 3/5 reads "Build: copying, 3/5", and with all three empty it
                // reads "Build: Not started".
                foreach (string value in new string[] { JobProgress.StateWord(row.State), row.Caption, row.Status })
                    if (!string.IsNullOrEmpty(value)) pieces.Add(value);
                parts[n] = nameOf(row) + ": " + (pieces.Count > 0 ? string.Join(", ", pieces) : "Not started");
            }
            AccessibleDescription = string.Join("; ", parts);
            // The timer runs only while some row has a Running cell and the control is visible; it
            // is checked again here and in OnVisibleChanged, and nowhere else.
            m_move.Enabled = moving && Visible;
            Invalidate();
        }

        /// <summary>The row's name, or the job's when the row has none.</summary>
        private string nameOf(StageRow row)
        {
            // Falls back to the job title, then to an empty string, so drawing never receives
            // null.
            return row.Name ?? m_title ?? string.Empty;
        }

        /// <summary>Whether any cell is moving, and so wants the clock.</summary>
        private bool moving
        {
            get
            {
                // A row with null Segments counts as not moving.
                return System.Array.Exists(m_rows, delegate(StageRow r)
                {
                    return r.Segments != null && System.Array.IndexOf(r.Segments, StageState.Running) >= 0;
                });
            }
        }

        /// <summary>Where the bar begins: past the name.</summary>
        private int barLeft
        {
            get { return DpiUnits.Px(this, StatusWidth); }
        }

        /// <summary>The bar's width: what is left of <paramref name="width"></paramref> beside the name and the status.</summary>
        private int barWidth(int width)
        {
            // Clamped to at least 1 so edges never works with zero or negative room on a narrow
            // control.
            return System.Math.Max(1, width - barLeft - DpiUnits.Px(this, 120));
        }

        /// <summary>How tall the column heads are.</summary>
        private int scaleHeight
        {
            get { return DaylightTheme.Strong.Height + DpiUnits.Px(this, ScaleGap); }
        }

        /// <summary>How tall a title is: the taller of it and the segment bar.</summary>
        private int headHeight
        {
            get { return System.Math.Max(m_name.Height, DpiUnits.Px(this, BarHeight + 4)); }
        }

        /// <summary>How tall the stacked list of rows wants to be at this <paramref name="width"></paramref>.</summary>
        public int PreferredHeight(int width)
        {
            // Starts below the column heads and adds each row exactly as OnPaint advances top.
            int height = scaleHeight;
            foreach (StageRow row in m_rows) height += rowHeight(row, width);
            return height;
        }

        /// <summary>How tall a caption is, wrapped to the room beside the name.</summary>
        private int captionHeight(StageRow row, int width)
        {
            // An empty caption is measured as a space, so every row keeps one caption line of
            // height even when nothing is drawn there.
            string text = string.IsNullOrEmpty(row.Caption) ? " " : row.Caption;
            Size size = new Size(System.Math.Max(1, width - barLeft), int.MaxValue);
            return TextRenderer.MeasureText(text, m_caption, size, CaptionFlags).Height;
        }

        /// <summary>How tall one row is: its title, its caption, and the gap.</summary>
        private int rowHeight(StageRow row, int width)
        {
            return headHeight + DpiUnits.Px(this, CaptionGap) + captionHeight(row, width) + DpiUnits.Px(this, RowGap);
        }

        /// <summary>The cell edges: five weighted cells with a small gap between them.</summary>
        private int[] edges(int width)
        {
            int gap = DpiUnits.Px(this, SegmentGap);
            // The four gaps are taken out first and added back per cell, so the last right edge
            // equals width. For width 500 and a 2 px gap, usable is 492 and the pairs are 0-77,
            // 79-156, 158-351, 357-421, 423-500.
            float usable = width - gap * (s_weights.Length - 1);
            float total = 0F;
            foreach (float weight in s_weights) total += weight;
            int[] edges = new int[s_weights.Length * 2];
            float position = 0F;
            for (int i = 0; i < s_weights.Length; i++)
            {
                // Even slots hold a cell's left edge and odd slots its right edge, both relative
                // to the bar's start.
                edges[2 * i] = (int)System.Math.Round(position / total * usable) + i * gap;
                position += s_weights[i];
                edges[2 * i + 1] = (int)System.Math.Round(position / total * usable) + i * gap;
            }
            return edges;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics graphics = e.Graphics;
            // Uses the parent's colour, so the control blends into its container; the same colour
            // is passed as the text background.
            Color backdrop = (Parent != null ? Parent.BackColor : DaylightTheme.Surface);
            graphics.Clear(backdrop);

            int left = barLeft;
            int width = barWidth(Width);
            int[] edges = this.edges(width);
            // Each heading starts at its cell's left edge and may run to the control's right edge,
            // so a long name spills over later cells until the ellipsis cuts it.
            for (int i = 0; i < JobProgress.SegmentNames.Length; i++)
            {
                Rectangle heading = new Rectangle(left + edges[2 * i], 0, Width - left - edges[2 * i], 0);
                heading.Height = DaylightTheme.Strong.Height;
                TextRenderer.DrawText(graphics, JobProgress.SegmentNames[i].ToUpperInvariant(), DaylightTheme.Strong,
                    heading, DaylightTheme.InkSecondary, backdrop, OneLine);
            }

            int top = scaleHeight;
            int head = headHeight;
            int bar = DpiUnits.Px(this, BarHeight);
            int status = DpiUnits.Px(this, StatusWidth);
            foreach (StageRow row in m_rows)
            {
                // The name gets a fixed column at the left, as tall as the head so it centres
                // against the bar.
                int right = DpiUnits.Px(this, NameWidth);
                Rectangle title = new Rectangle(0, top, right, head);
                TextRenderer.DrawText(graphics, nameOf(row), m_name, title,
                    DaylightTheme.Ink, backdrop, OneLine);

                // Centres the bar vertically within the head height.
                int y = top + (head - bar) / 2;
                graphics.SmoothingMode = SmoothingMode.AntiAlias;
                for (int i = 0; i < edges.Length / 2; i++)
                {
                    // When Segments is present it is indexed 0 to 4; a row without Segments draws
                    // every cell as Waiting.
                    StageState state = (row.Segments != null ? row.Segments[i] : StageState.Waiting);
                    int cellRight = edges[2 * i + 1];
                    // A joined row draws cells 1 and 2 as one bar spanning both, coloured by
                    // segment 2's state.
                    if (row.Joined && i == 1)
                    {
                        cellRight = edges[5];
                        state = (row.Segments != null ? row.Segments[2] : StageState.Waiting);
                    }
                    drawSegment(graphics, new Rectangle(left + edges[2 * i], y, cellRight - edges[2 * i], bar), state, row.Ready);
                    // Skips cell 2, which the merged bar has already covered.
                    if (row.Joined && i == 1) i++;
                }
                graphics.SmoothingMode = SmoothingMode.None;
                if (!string.IsNullOrEmpty(row.Status))
                {
                    Rectangle result = new Rectangle(Width - status, top, status, head);
                    // A failed fetch shows the status in the danger colour even if the row is
                    // ready.
                    Color color = row.Fetch == StageState.Failed ? DaylightTheme.Danger
                        : row.Ready ? DaylightTheme.Success : DaylightTheme.InkSecondary;
                    TextRenderer.DrawText(graphics, row.Status, m_status, result, color,
                        backdrop, OneLine | TextFormatFlags.Right);
                }

                int captionTop = top + head + DpiUnits.Px(this, CaptionGap);
                if (!string.IsNullOrEmpty(row.Caption))
                {
                    // The caption is wrapped to the width from the bar's left edge to the
                    // control's edge, the same width rowHeight measures with, so the text fits the
                    // space reserved for it.
                    Rectangle word = new Rectangle(left, captionTop, Width - left, captionHeight(row, Width));
                    Color color = row.State == StageState.Failed ? DaylightTheme.Danger : DaylightTheme.InkSecondary;
                    TextRenderer.DrawText(graphics, row.Caption, m_caption, word, color,
                        backdrop, CaptionFlags);
                }

                // Advances by the same rowHeight that PreferredHeight sums.
                top += rowHeight(row, Width);
            }
        }

        private void drawSegment(Graphics graphics, Rectangle r, StageState state, bool ready)
        {
            // Cells can round to zero or negative width when the control is very narrow; these are
            // not drawn.
            if (r.Width <= 0) return;
            using (GraphicsPath path = DaylightTheme.RoundedRectangle(r, DpiUnits.Px(this, Radius)))
            {
                Color fill;
                switch (state)
                {
                    // Waiting, Running and any other state fall to the default well colour;
                    // Running cells then get stripes on top.
                    case StageState.Done: fill = ready ? DaylightTheme.Success : DaylightTheme.InkSecondary; break;
                    case StageState.Failed: fill = DaylightTheme.Danger; break;
                    case StageState.Stopped: fill = DaylightTheme.Warning; break;
                    default: fill = DaylightTheme.Well; break;
                }
                using (SolidBrush brush = new SolidBrush(fill)) graphics.FillPath(brush, path);
                if (state != StageState.Running) return;

                // Saves the clip so the stripes are confined to the rounded cell and the rest of
                // the paint is unaffected.
                Region clip = graphics.Clip;
                graphics.SetClip(path, CombineMode.Intersect);
                int stripe = DpiUnits.Px(this, Stripe);
                // Masking keeps the tick count non-negative after it wraps. The offset goes from 0
                // to one stripe width each second, so at a 17 px stripe, 500 ms in gives 8.5 px.
                float offset = (System.Environment.TickCount & int.MaxValue) % 1000F / 1000F * stripe;
                using (SolidBrush stroke = new SolidBrush(DaylightTheme.InkSecondary))
                {
                    // Starting a full height and stripe to the left lets the first slanted band
                    // cover the cell's left corner at any offset; each band is a parallelogram
                    // half a stripe wide.
                    for (float x = r.Left - r.Height - stripe + offset; x < r.Right; x += stripe)
                        graphics.FillPolygon(stroke, new PointF[] {
                            new PointF(x, r.Bottom), new PointF(x + r.Height, r.Top),
                            new PointF(x + r.Height + stripe / 2F, r.Top), new PointF(x + stripe / 2F, r.Bottom) });
                }
                graphics.Clip = clip;
            }
        }

        protected override void OnVisibleChanged(System.EventArgs e)
        {
            base.OnVisibleChanged(e);
            // Rechecks after the base call so a hidden control stops the timer and a shown one
            // restarts it only if a cell is running.
            m_move.Enabled = moving && Visible;
        }

        protected override void Dispose(bool disposing)
        {
            // The timer and fonts are released only on an explicit dispose; the finalizer path
            // leaves them to their own finalizers.
            if (disposing)
            {
                m_move.Dispose();
                m_name.Dispose();
                m_caption.Dispose();
                m_status.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
