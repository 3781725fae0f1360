using System;
using System.Drawing;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using Welvoro.Comm.Gui.UtilityControls;

namespace Welvoro.Comm.Gui.Forms
{
    /// <summary>
    /// The startup screen: an artwork header, the application name and its
    /// date, status lines held on a 2 x 4 grid, and a progress bar that fills
    /// while a count of "N of total" is posted and loops meanwhile.
    /// </summary>
    public class Splash : Form
    {
        /// <summary>
        /// Logical pixels at 96 DPI, scaled through S(). The header is ArtH tall and the form H;
        /// the name row, sub-text, bar and status line sit at fixed offsets between 220 and 352.
        /// </summary>
        private const int W = 600;
        private const int ArtH = 220;
        private const int H = 352;
        private const int Pad = 32;

        /// <summary>
        /// Set only by CloseSplashScreen; while it is false, FormClosing cancels every close,
        /// including Alt+F4 and system closes.
        /// </summary>
        private bool m_closeSplashScreenFlag;
        private Image m_art;
        private Bitmap m_artScaled;
        /// <summary>
        /// Null while no count is posted, which makes the bar loop; otherwise a value in 0..1 for
        /// the determinate fill.
        /// </summary>
        private double? m_fraction;
        private double m_phase;
        private readonly Timer m_tick;
        private readonly Font m_nameFont, m_bodyFont, m_dataFont;

        // Two columns of four rows, indexed col * 4 + row.
        private readonly string[] m_texts = new string[8];

        public Splash()
        {
            SetStyle(ControlStyles.UserPaint | ControlStyles.ResizeRedraw | ControlStyles.AllPaintingInWmPaint
                   | ControlStyles.OptimizedDoubleBuffer, true);

            FormBorderStyle = FormBorderStyle.None;
            StartPosition = FormStartPosition.CenterScreen;
            ShowInTaskbar = false;
            BackColor = DaylightTheme.Surface;
            Text = "CoolSim";
            ClientSize = new Size(S(W), S(H));

            m_nameFont = new Font(DaylightTheme.Strong.FontFamily, 15, FontStyle.Regular);
            m_bodyFont = new Font(DaylightTheme.Body.FontFamily, DaylightTheme.Body.Size, FontStyle.Regular);
            m_dataFont = new Font(DaylightTheme.Data.FontFamily, 9.75f, FontStyle.Regular);

            // The bar keeps moving while no count is posted.
            m_tick = new Timer { Interval = 30 };
            m_tick.Tick += delegate
            {
                // The phase runs 0..1 and wraps; at 0.025 per 30 ms tick, one sweep takes 40
                // ticks, about 1.2 s.
                m_phase = (m_phase + 0.025) % 1.0;
                // Only the bar's rectangle is repainted, and only while it is looping.
                if (!m_fraction.HasValue) Invalidate(Bar());
            };

            FormClosing += Splash_FormClosing;
        }

        /// <summary>
        /// The timer is tied to the window handle so it never ticks for a form without one.
        /// </summary>
        protected override void OnHandleCreated(EventArgs e) { base.OnHandleCreated(e); m_tick.Start(); }
        protected override void OnHandleDestroyed(EventArgs e) { m_tick.Stop(); base.OnHandleDestroyed(e); }

        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams cp = base.CreateParams;
                // Drop shadow around the borderless window.
                cp.ClassStyle |= 0x20000;
                return cp;
            }
        }

        // The form is laid out in logical pixels and drawn at the screen's DPI.
        private int S(int px) { return DpiUnits.Px(this, px); }

        /// <summary>
        /// Example at 120 DPI: x 40, y 368, width 670, height 5. Max(2, ...) keeps the bar visible
        /// when S(4) rounds small.
        /// </summary>
        private Rectangle Bar()
        {
            return new Rectangle(S(Pad), S(294), S(W - 2 * Pad), Math.Max(2, S(4)));
        }

        #region Public API
        /// <summary>
        /// Application.Run starts a message loop on this thread and returns only when the form
        /// closes. A call from another thread re-posts itself to the handle's thread.
        /// </summary>
        public void ShowSplashScreen()
        {
            if (InvokeRequired)
            {
                BeginInvoke(new SplashShowCloseDelegate(ShowSplashScreen));
                return;
            }
            Show();
            SetTopLevel(true);
            Application.Run(this);
        }

        public void CloseSplashScreen()
        {
            if (InvokeRequired)
            {
                BeginInvoke(new SplashShowCloseDelegate(CloseSplashScreen));
                return;
            }
            // Set before Close so Splash_FormClosing lets this close through.
            m_closeSplashScreenFlag = true;
            Close();
        }

        public void SetImage(System.IO.Stream stream)
        {
            if (InvokeRequired)
            {
                BeginInvoke(new SplashUpdateImageDelegate(SetImage), stream);
                return;
            }
            // Image.FromStream needs the stream to stay open for the image's lifetime. The cached
            // scaled copy is dropped so the next paint rebuilds it.
            m_art = Image.FromStream(stream);
            m_artScaled?.Dispose(); m_artScaled = null;
            Invalidate();
        }

        /// <summary>
        /// Sets one of the 2 x 4 slots; rows 0-3, columns 0-1. Slot (0,0) is
        /// the application name, (1,1) its date and (2,1) the sub-text; the
        /// others join into the status line. A count of "N of total" in
        /// (2,1) drives the bar's determinate fill.
        /// </summary>
        public void SetText(int row, int col, string text)
        {
            if (InvokeRequired)
            {
                BeginInvoke(new SplashUpdateTextDelegate(SetText), row, col, text);
                return;
            }
            // Rows 0-3 and columns 0-1 only. Other pairs either land in another slot (row 4, col 0
            // is slot (0,1)) or run past the array and throw.
            m_texts[col * 4 + row] = text;
            if (row == 2 && col == 1)
            {
                // "Loading 3 of 12" gives 0.25. No match, null text or a total of 0 clears the
                // fraction and the bar loops; N above total is capped at 1.
                Match m = s_count.Match(text ?? "");
                double total;
                m_fraction = m.Success && double.TryParse(m.Groups[2].Value, out total) && total > 0
                    ? Math.Min(1.0, double.Parse(m.Groups[1].Value) / total) : (double?)null;
            }
            Invalidate();
        }

        private string Slot(int row, int col) { return m_texts[col * 4 + row] ?? ""; }

        private static string Join(params string[] parts)
        {
            // Null and whitespace-only slots are dropped, so Join("a", "", "b") gives "a b" with
            // no doubled space.
            return string.Join(" ", Array.FindAll(parts, p => !string.IsNullOrWhiteSpace(p)));
        }
        #endregion

        protected override void OnPaint(PaintEventArgs e)
        {
            Graphics g = e.Graphics;
            Rectangle art = new Rectangle(0, 0, ClientSize.Width, S(ArtH));
            using (SolidBrush ground = new SolidBrush(DaylightTheme.Ground))
                g.FillRectangle(ground, art);

            // The art is fitted on width and centred vertically in the header.
            if (m_art != null)
            {
                Size fit = ImageScale.FitWidth(m_art, art.Width);
                // Rescaled only when the fitted size changes, such as after a DPI change;
                // otherwise the cached bitmap is reused.
                if (m_artScaled == null || m_artScaled.Size != fit)
                {
                    m_artScaled?.Dispose();
                    m_artScaled = ImageScale.ToSize(m_art, fit);
                }
                // Art taller than the header gets a negative Y and is cropped equally top and
                // bottom.
                g.DrawImageUnscaled(m_artScaled, 0, (art.Height - fit.Height) / 2);
            }

            using (Pen hair = new Pen(DaylightTheme.Hairline)) g.DrawLine(hair, 0, art.Bottom, ClientSize.Width, art.Bottom);

            int padX = S(Pad), usable = ClientSize.Width - padX * 2;

            Rectangle nameR = new Rectangle(padX, S(234), usable, S(30));
            TextRenderer.DrawText(g, Slot(0, 0), m_nameFont, nameR, DaylightTheme.Ink,
                TextFormatFlags.Bottom | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPadding);
            TextRenderer.DrawText(g, Slot(1, 1), m_dataFont, nameR, DaylightTheme.InkSecondary,
                TextFormatFlags.Bottom | TextFormatFlags.Right | TextFormatFlags.NoPadding);

            // The sub-text sits between the name and the bar.
            TextRenderer.DrawText(g, Slot(2, 1), m_bodyFont, new Rectangle(padX, S(270), usable, S(18)),
                DaylightTheme.InkSecondary,
                TextFormatFlags.EndEllipsis | TextFormatFlags.VerticalCenter | TextFormatFlags.NoPadding);

            // The bar: track (Well) and fill (Accent); without a count a
            // quarter-width segment loops across, with one the fill is laid.
            Rectangle bar = Bar();
            using (SolidBrush well = new SolidBrush(DaylightTheme.Well), fill = new SolidBrush(DaylightTheme.Accent))
            {
                g.FillRectangle(well, bar);
                if (m_fraction.HasValue)
                    g.FillRectangle(fill, bar.X, bar.Y, (int)Math.Round(bar.Width * m_fraction.Value), bar.Height);
                else
                {
                    int panel = bar.Width / 4;
                    // At phase 0 the segment sits just left of the bar, and at phase 1 it starts
                    // at bar.Right, so it enters and leaves fully. Intersect clips it to the
                    // track.
                    int panelX = bar.X - panel + (int)Math.Round((bar.Width + panel) * m_phase);
                    Rectangle seg = Rectangle.Intersect(bar, new Rectangle(panelX, bar.Y, panel, bar.Height));
                    if (!seg.IsEmpty) g.FillRectangle(fill, seg);
                }
            }

            // The status line: rows 1-3 of column 0 on the left, rows 0 and 3 of column 1 on the right.
            Rectangle statusR = new Rectangle(padX, S(314), usable, S(20));
            TextRenderer.DrawText(g, Join(Slot(1, 0), Slot(2, 0), Slot(3, 0)), m_bodyFont, statusR,
                DaylightTheme.InkMuted, TextFormatFlags.VerticalCenter | TextFormatFlags.NoPadding);
            TextRenderer.DrawText(g, Join(Slot(0, 1), Slot(3, 1)), m_bodyFont, statusR,
                DaylightTheme.InkMuted, TextFormatFlags.Right | TextFormatFlags.VerticalCenter | TextFormatFlags.NoPadding);

            // Crisp 1 px edge.
            using (Pen edge = new Pen(DaylightTheme.Border))
                g.DrawRectangle(edge, 0, 0, ClientSize.Width - 1, ClientSize.Height - 1);
        }

        private static readonly Regex s_count = new Regex("(\\d+)\\s+of\\s+(\\d+)");

        private void Splash_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (!m_closeSplashScreenFlag) e.Cancel = true;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                m_tick.Dispose();
                // The three fonts are created in the constructor and owned here; theme fonts are
                // only read.
                m_artScaled?.Dispose(); m_art?.Dispose();
                m_nameFont.Dispose(); m_bodyFont.Dispose(); m_dataFont.Dispose();
            }
            base.Dispose(disposing);
        }

        private delegate void SplashShowCloseDelegate();
        private delegate void SplashUpdateImageDelegate(System.IO.Stream imageStream);
        private delegate void SplashUpdateTextDelegate(int row, int col, string text);
    }
}
