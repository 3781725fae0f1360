// Part of the stand-in for the DockPanelSuite theme packages (see DockPanelThemes.cs): plain tab
// strips, pane captions and auto-hide strips, drawn with the theme's skin colours.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace WeifenLuo.WinFormsUI.Docking
{
    internal class PlainStripFactory : DockPanelExtender.IAutoHideStripFactory, DockPanelExtender.IDockPaneCaptionFactory, DockPanelExtender.IDockPaneStripFactory
    {
        public AutoHideStripBase CreateAutoHideStrip(DockPanel panel) { return new PlainAutoHideStrip(panel); }
        public DockPaneCaptionBase CreateDockPaneCaption(DockPane pane) { return new PlainDockPaneCaption(pane); }
        public DockPaneStripBase CreateDockPaneStrip(DockPane pane) { return new PlainDockPaneStrip(pane); }
    }

    internal static class PlainDraw
    {
        public const TextFormatFlags Flags = TextFormatFlags.VerticalCenter | TextFormatFlags.HorizontalCenter | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix | TextFormatFlags.SingleLine;

        public static void Tab(Graphics g, Rectangle r, string text, Font font, Color back, Color fore)
        {
            using (SolidBrush b = new SolidBrush(back))
                g.FillRectangle(b, r);
            g.DrawRectangle(SystemPens.ControlDark, r.X, r.Y, r.Width - 1, r.Height - 1);
            TextRenderer.DrawText(g, text, font, r, fore, Flags);
        }

        public static PlainThemeBase Theme(DockPanel panel)
        {
            return panel?.Theme as PlainThemeBase;
        }

        public static string TextOf(IDockContent content)
        {
            return content?.DockHandler?.TabText ?? string.Empty;
        }
    }

    /// <summary>Tabs of the auto-hidden contents along the edges of the dock panel.</summary>
    internal class PlainAutoHideStrip : AutoHideStripBase
    {
        private readonly Dictionary<IDockContent, Rectangle> m_tabs = new Dictionary<IDockContent, Rectangle>();

        public PlainAutoHideStrip(DockPanel panel) : base(panel)
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);
            BackColor = PlainDraw.Theme(panel)?.StripBack ?? SystemColors.ControlLight;
            // The strip covers the whole panel and draws only its edges; kept behind the dock
            // windows so that the docked contents stay in sight.
            panel.Layout += (s, e) => SendToBack();
        }

        protected override int MeasureHeight()
        {
            return Font.Height + 8;
        }

        private void layoutTabs(Graphics g)
        {
            m_tabs.Clear();
            int t = MeasureHeight();
            int top = PanesTop.Count > 0 ? t : 0, bottom = PanesBottom.Count > 0 ? t : 0;
            int left = PanesLeft.Count > 0 ? t : 0;
            layoutSide(g, PanesLeft, new Point(0, top), true, t);
            layoutSide(g, PanesRight, new Point(Width - t, top), true, t);
            layoutSide(g, PanesTop, new Point(left, 0), false, t);
            layoutSide(g, PanesBottom, new Point(left, Height - bottom), false, t);
        }

        private void layoutSide(Graphics g, PaneCollection panes, Point start, bool vertical, int thickness)
        {
            Point at = start;
            foreach (Pane pane in panes)
            {
                foreach (Tab tab in pane.AutoHideTabs)
                {
                    int length = TextRenderer.MeasureText(g, PlainDraw.TextOf(tab.Content), Font).Width + 16;
                    Rectangle r = vertical ? new Rectangle(at.X, at.Y, thickness, length) : new Rectangle(at.X, at.Y, length, thickness);
                    m_tabs[tab.Content] = r;
                    if (vertical) at.Y += length + 2; else at.X += length + 2;
                }
                if (vertical) at.Y += 6; else at.X += 6;
            }
        }

        protected override Rectangle GetTabBounds(Tab tab)
        {
            using (Graphics g = CreateGraphics())
                layoutTabs(g);
            Rectangle r;
            return m_tabs.TryGetValue(tab.Content, out r) ? r : Rectangle.Empty;
        }

        protected override IDockContent HitTest(Point point)
        {
            using (Graphics g = CreateGraphics())
                layoutTabs(g);
            foreach (KeyValuePair<IDockContent, Rectangle> tab in m_tabs)
            {
                if (tab.Value.Contains(point))
                    return tab.Key;
            }
            return null;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            e.Graphics.Clear(BackColor);
            layoutTabs(e.Graphics);
            foreach (KeyValuePair<IDockContent, Rectangle> tab in m_tabs)
            {
                Rectangle r = tab.Value;
                using (SolidBrush b = new SolidBrush(PlainDraw.Theme(DockPanel)?.TabInactiveBack ?? SystemColors.Control))
                    e.Graphics.FillRectangle(b, r);
                e.Graphics.DrawRectangle(SystemPens.ControlDark, r.X, r.Y, r.Width - 1, r.Height - 1);
                if (r.Height > r.Width)
                {
                    using (StringFormat format = new StringFormat { FormatFlags = StringFormatFlags.DirectionVertical, Alignment = StringAlignment.Center, LineAlignment = StringAlignment.Center })
                        e.Graphics.DrawString(PlainDraw.TextOf(tab.Key), Font, SystemBrushes.ControlText, r, format);
                }
                else
                {
                    TextRenderer.DrawText(e.Graphics, PlainDraw.TextOf(tab.Key), Font, r, SystemColors.ControlText, PlainDraw.Flags);
                }
            }
        }

        protected override void OnRefreshChanges()
        {
            Invalidate();
        }
    }

    /// <summary>The caption of a tool window pane: its title on the active or inactive colour.</summary>
    internal class PlainDockPaneCaption : DockPaneCaptionBase
    {
        public PlainDockPaneCaption(DockPane pane) : base(pane)
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);
        }

        protected override int MeasureHeight()
        {
            return Font.Height + 6;
        }

        /// <summary>
        /// Draws only the pane's title over its active or inactive colour. The caption of the
        /// DockPanelSuite VS2005 theme also carries close, auto-hide and options buttons, but this
        /// caption has no buttons at all.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            PlainThemeBase theme = PlainDraw.Theme(DockPane.DockPanel);
            bool active = DockPane.IsActivated;
            Color back = theme == null ? (active ? SystemColors.ActiveCaption : SystemColors.InactiveCaption) : (active ? theme.CaptionActiveBack : theme.CaptionInactiveBack);
            Color fore = theme == null ? (active ? SystemColors.ActiveCaptionText : SystemColors.InactiveCaptionText) : (active ? theme.CaptionActiveText : theme.CaptionInactiveText);
            using (SolidBrush b = new SolidBrush(back))
                e.Graphics.FillRectangle(b, ClientRectangle);
            Rectangle text = new Rectangle(4, 0, Width - 8, Height);
            TextRenderer.DrawText(e.Graphics, DockPane.CaptionText, Font, text, fore, TextFormatFlags.VerticalCenter | TextFormatFlags.Left | TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix | TextFormatFlags.SingleLine);
        }

        protected override void OnRefreshChanges()
        {
            Invalidate();
        }
    }

    /// <summary>The tabs of a pane's contents; the active content's tab is highlighted.</summary>
    internal class PlainDockPaneStrip : DockPaneStripBase
    {
        public PlainDockPaneStrip(DockPane pane) : base(pane)
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);
        }

        protected override int MeasureHeight()
        {
            // A tool window with a single content shows no tab; its caption names it.
            if (Appearance == DockPane.AppearanceStyle.ToolWindow && Tabs.Count <= 1)
                return 0;
            return Font.Height + 8;
        }

        /// <summary>
        /// Each tab is as wide as its text plus 16 pixels, and the tabs sit end to end from x 0
        /// across the full strip height. The DockPanelSuite VS2005 strip shrinks tool-window tabs
        /// to fit the pane and adds close and window-list buttons for document tabs. Here nothing
        /// is shrunk and there are no buttons, so tabs past the strip's width are cut off.
        /// </summary>
        private List<Rectangle> layoutTabs(Graphics g)
        {
            List<Rectangle> rects = new List<Rectangle>();
            int x = 0;
            for (int i = 0; i < Tabs.Count; i++)
            {
                int width = TextRenderer.MeasureText(g, PlainDraw.TextOf(Tabs[i].Content), Font).Width + 16;
                rects.Add(new Rectangle(x, 0, width, Height));
                x += width;
            }
            return rects;
        }

        protected override Rectangle GetTabBounds(Tab tab)
        {
            using (Graphics g = CreateGraphics())
            {
                int index = Tabs.IndexOf(tab);
                List<Rectangle> rects = layoutTabs(g);
                return index >= 0 && index < rects.Count ? rects[index] : Rectangle.Empty;
            }
        }

        protected override int HitTest(Point point)
        {
            using (Graphics g = CreateGraphics())
            {
                List<Rectangle> rects = layoutTabs(g);
                for (int i = 0; i < rects.Count; i++)
                {
                    if (rects[i].Contains(point))
                        return i;
                }
            }
            return -1;
        }

        /// <summary>
        /// The strip never scrolls, so this does nothing. In the DockPanelSuite VS2005 strip, this
        /// call shifts the document tabs until the given content's tab is in view.
        /// </summary>
        protected override void EnsureTabVisible(IDockContent content)
        {
        }

        /// <summary>The outline shown while dragging the tab: the pane with the tab, on the screen.</summary>
        public override GraphicsPath GetOutline(int index)
        {
            GraphicsPath path = new GraphicsPath();
            Rectangle pane = DockPane.RectangleToScreen(DockPane.ClientRectangle);
            path.AddRectangle(pane);
            if (index >= 0 && index < Tabs.Count)
                path.AddRectangle(RectangleToScreen(GetTabBounds(Tabs[index])));
            return path;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            PlainThemeBase theme = PlainDraw.Theme(DockPane.DockPanel);
            e.Graphics.Clear(theme?.StripBack ?? SystemColors.Control);
            List<Rectangle> rects = layoutTabs(e.Graphics);
            for (int i = 0; i < rects.Count; i++)
            {
                bool active = Tabs[i].Content == DockPane.ActiveContent;
                PlainDraw.Tab(e.Graphics, rects[i], PlainDraw.TextOf(Tabs[i].Content), Font,
                    active ? (theme?.TabActiveBack ?? SystemColors.Window) : (theme?.TabInactiveBack ?? SystemColors.ControlLight),
                    theme?.TabText ?? SystemColors.ControlText);
            }
        }

        protected override void OnRefreshChanges()
        {
            Invalidate();
        }
    }
}
