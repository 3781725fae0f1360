/*
 * Paints WinForms menu bars, tool strips and drop-downs in a fixed light palette. Apply installs
 * one shared renderer on a strip and sets its font, tooltip and padding, and ApplyToDesignedMenu
 * also walks the item tree so top-level and nested menu items get different padding. During
 * painting the framework calls the overridden hooks. The background hook asks DWM for small
 * rounded corners once per drop-down window handle, and the border hook reads that per-strip
 * result from m_corners to decide whether to draw its own outline. fillRounded and drawLines are
 * shared antialiased helpers that restore the caller's smoothing mode.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.UtilityControls {
	public class DaylightMenuRenderer : ToolStripRenderer {
		/// <summary>
		/// Records the window handle rounding was last requested for and whether DWM accepted it. A
		/// recreated handle differs, so the request is made again.
		/// </summary>
		private sealed class Corners {
			public IntPtr Handle;

			public bool Rounded;
		}

		/// <summary>
		/// The palette is protected, so derived renderers can use it with the helpers below.
		/// </summary>
		protected static readonly Color s_strip = Color.FromArgb(245, 245, 245);

		protected static readonly Color s_dropDown = Color.White;

		protected static readonly Color s_hover = Color.FromArgb(224, 224, 224);

		protected static readonly Color s_border = Color.FromArgb(204, 204, 204);

		protected static readonly Color s_separator = Color.FromArgb(224, 227, 230);

		protected static readonly Color s_text = Color.FromArgb(26, 26, 26);

		protected static readonly Color s_textSecondary = Color.FromArgb(102, 102, 102);

		protected static readonly Color s_textMuted = Color.FromArgb(153, 153, 153);

		protected static readonly Color s_accent = Color.FromArgb(21, 101, 192);

		/// <summary>
		/// Every strip passed to Apply gets this same instance, so per-strip state must live in
		/// m_corners rather than in plain fields.
		/// </summary>
		private static readonly DaylightMenuRenderer s_instance = new DaylightMenuRenderer();

		/// <summary>
		/// Returns an HRESULT, where 0 means success.
		/// </summary>
		[DllImport("dwmapi.dll")]
		private static extern int DwmSetWindowAttribute(IntPtr hwnd, int attribute, ref int value, int size);

		public static void Apply(ToolStrip strip) {
			strip.Renderer = s_instance;
			strip.Font = DaylightTheme.Body;
			DaylightToolTip.Attach(strip);
			if (strip is MenuStrip) {
				strip.Padding = new Padding(4, 2, 4, 2);
			} else {
				strip.Padding = new Padding(1, 4, 1, 4);
			}
		}

		public static void ApplyToDesignedMenu(ToolStrip strip) {
			Apply(strip);
			// Only a MenuStrip's direct items count as top level, and everything nested below them
			// is styled as drop-down items.
			styleItems(strip.Items, strip is MenuStrip);
		}

		private static void styleItems(ToolStripItemCollection items, bool topLevel) {
			// Only ToolStripMenuItem entries are styled and descended into. Separators and other
			// item types are left as they are.
			foreach (object item in items) {
				if (item is ToolStripMenuItem menuItem) {
					StyleItem(menuItem, topLevel);
					styleItems(menuItem.DropDownItems, topLevel: false);
				}
			}
		}

		public static void StyleItem(ToolStripMenuItem item, bool topLevel) {
			if (topLevel) {
				item.Padding = new Padding(8, 3, 8, 3);
				return;
			}
			item.Padding = new Padding(0, 4, 0, 4);
			// The handler runs on every opening, so the child drop-down's padding is reapplied
			// each time it shows.
			item.DropDownOpening += delegate {
				item.DropDown.Padding = new Padding(1, 4, 1, 4);
			};
		}

		/// <summary>
		/// Entries do not keep strips alive and vanish when a strip is collected.
		/// </summary>
		private readonly ConditionalWeakTable<ToolStrip, Corners> m_corners = new ConditionalWeakTable<ToolStrip, Corners>();

		protected override void OnRenderToolStripBackground(ToolStripRenderEventArgs e) {
			// Rounding is requested here because the background is painted before the border hook
			// reads the result.
			if (e.ToolStrip is ToolStripDropDown dropDown) {
				roundCorners(dropDown);
				e.Graphics.Clear(s_dropDown);
			} else {
				e.Graphics.Clear(s_strip);
			}
		}

		protected override void OnRenderToolStripBorder(ToolStripRenderEventArgs e) {
			Rectangle bounds = new Rectangle(Point.Empty, e.ToolStrip.Size);
			if (e.ToolStrip is ToolStripDropDown) {
				// The framework's own outline is skipped only when DWM accepted rounding. Width -
				// 1 keeps the pen inside the strip, so a 200×100 drop-down is outlined from 0 to
				// 199 and from 0 to 99.
				if (!m_corners.TryGetValue(e.ToolStrip, out var value) || !value.Rounded) {
					using (Pen pen = new Pen(s_border)) {
						e.Graphics.DrawRectangle(pen, 0, 0, bounds.Width - 1, bounds.Height - 1);
					}
				}
			} else if (e.ToolStrip is MenuStrip) {
				using (Pen pen = new Pen(s_separator)) {
					// Menu bars get only a bottom rule, and other strips get no border.
					e.Graphics.DrawLine(pen, 0, bounds.Height - 1, bounds.Width, bounds.Height - 1);
				}
			}
		}

		private void roundCorners(ToolStripDropDown dropDown) {
			// With no handle, no entry is created, so the next paint tries again.
			if (!dropDown.IsHandleCreated) {
				return;
			}
			Corners corners = m_corners.GetOrCreateValue(dropDown);
			// The same handle means this window was already attempted, whether or not it
			// succeeded, so DWM is not called on every paint.
			if (corners.Handle == dropDown.Handle) {
				return;
			}
			corners.Handle = dropDown.Handle;
			// This is reset before trying, so a failure leaves Rounded false and the border hook
			// draws the rectangle instead.
			corners.Rounded = false;
			try {
				const int DWMWA_WINDOW_CORNER_PREFERENCE = 33;
				const int DWMWA_BORDER_COLOR = 34;
				const int DWMWCP_ROUNDSMALL = 3;
				int cornerPreference = DWMWCP_ROUNDSMALL;
				// The border colour is set only after the corner request succeeds, and Rounded
				// becomes true even though that second call's result is ignored. Without dwmapi or
				// this entry point, the catches leave Rounded false.
				if (DwmSetWindowAttribute(dropDown.Handle, DWMWA_WINDOW_CORNER_PREFERENCE, ref cornerPreference, 4) == 0) {
					int borderColor = ColorTranslator.ToWin32(s_border);
					DwmSetWindowAttribute(dropDown.Handle, DWMWA_BORDER_COLOR, ref borderColor, 4);
					corners.Rounded = true;
				}
			} catch (DllNotFoundException) {
			} catch (EntryPointNotFoundException) {
			}
		}

		protected override void OnRenderMenuItemBackground(ToolStripItemRenderEventArgs e) {
			ToolStripItem item = e.Item;
			if (item.Selected || item.Pressed) {
				// Drop-down highlights are inset 4 px at the sides and 1 px vertically, so a
				// 120×22 item fills (4, 1, 112, 20). Top-level highlights are inset 1 px and 2 px.
				Rectangle r = (item.IsOnDropDown ? new Rectangle(4, 1, item.Width - 8, item.Height - 2) : new Rectangle(1, 2, item.Width - 2, item.Height - 4));
				fillRounded(e.Graphics, r, 4, s_hover);
			}
		}

		protected override void OnRenderItemText(ToolStripItemTextRenderEventArgs e) {
			// Shortcut text is recognised only when ShortcutKeyDisplayString is set and equals the
			// text being drawn. Otherwise it gets the primary colour.
			bool isShortcut = e.Item is ToolStripMenuItem toolStripMenuItem && !string.IsNullOrEmpty(toolStripMenuItem.ShortcutKeyDisplayString) && e.Text == toolStripMenuItem.ShortcutKeyDisplayString;
			if (!e.Item.Enabled) {
				e.TextColor = s_textMuted;
			} else {
				e.TextColor = (isShortcut ? s_textSecondary : s_text);
			}
			e.TextRectangle = rowCentered(e.Item, e.TextRectangle);
			base.OnRenderItemText(e);
		}

		protected override void OnRenderArrow(ToolStripArrowRenderEventArgs e) {
			Rectangle arrowRectangle = e.ArrowRectangle;
			float centerX = arrowRectangle.Left + arrowRectangle.Width / 2f;
			// On drop-downs the arrow is centred on the whole row height instead of the arrow
			// rectangle.
			float centerY = ((e.Item != null && e.Item.IsOnDropDown) ? (e.Item.Height / 2f) : (arrowRectangle.Top + arrowRectangle.Height / 2f));
			PointF[] points;
			// Each chevron spans 8 px and points 3.5 px deep, and the default case draws the
			// right-pointing form.
			switch (e.Direction) {
			case ArrowDirection.Left:
				points = new PointF[3]
				{
					new PointF(centerX + 1.5f, centerY - 4f),
					new PointF(centerX - 2f, centerY),
					new PointF(centerX + 1.5f, centerY + 4f)
				};
				break;
			case ArrowDirection.Up:
				points = new PointF[3]
				{
					new PointF(centerX - 4f, centerY + 1.5f),
					new PointF(centerX, centerY - 2f),
					new PointF(centerX + 4f, centerY + 1.5f)
				};
				break;
			case ArrowDirection.Down:
				points = new PointF[3]
				{
					new PointF(centerX - 4f, centerY - 1.5f),
					new PointF(centerX, centerY + 2f),
					new PointF(centerX + 4f, centerY - 1.5f)
				};
				break;
			default:
				points = new PointF[3]
				{
					new PointF(centerX - 1.5f, centerY - 4f),
					new PointF(centerX + 2f, centerY),
					new PointF(centerX - 1.5f, centerY + 4f)
				};
				break;
			}
			// An arrow without an item is drawn in the enabled colour.
			drawLines(e.Graphics, points, (e.Item == null || e.Item.Enabled) ? s_textSecondary : s_textMuted);
		}

		private static Rectangle rowCentered(ToolStripItem item, Rectangle r) {
			// Only drop-down items are re-centred, and an empty rectangle passes through. For
			// example, a 16 px rectangle in a 24 px row moves to Y = 4.
			if (!item.IsOnDropDown || r == Rectangle.Empty) {
				return r;
			}
			return new Rectangle(r.X, (item.Height - r.Height) / 2, r.Width, r.Height);
		}

		protected override void OnRenderItemImage(ToolStripItemImageRenderEventArgs e) {
			Rectangle r = rowCentered(e.Item, e.ImageRectangle);
			if (e.Image != null && !(r == Rectangle.Empty)) {
				if (e.Item.Enabled) {
					e.Graphics.DrawImage(e.Image, r);
				} else {
					// The disabled image is blended against the drop-down background colour.
					ControlPaint.DrawImageDisabled(e.Graphics, e.Image, r.X, r.Y, s_dropDown);
				}
			}
		}

		protected override void OnRenderItemCheck(ToolStripItemImageRenderEventArgs e) {
			Rectangle r = rowCentered(e.Item, e.ImageRectangle);
			// An item with an image shows its checked state as a rounded highlight 2 px larger on
			// each side instead of a tick.
			if (e.Item.Image != null) {
				fillRounded(e.Graphics, Rectangle.Inflate(r, 2, 2), 3, s_hover);
				return;
			}
			// The tick sits in a 16×16 box centred in r, so a 20 px wide r puts its left edge at
			// r.Left + 2.
			float left = r.Left + (r.Width - 16f) / 2f;
			float top = r.Top + (r.Height - 16f) / 2f;
			PointF[] points = new PointF[3]
			{
				new PointF(left + 3.5f, top + 8.5f),
				new PointF(left + 6.5f, top + 11.5f),
				new PointF(left + 12.5f, top + 4.5f)
			};
			drawLines(e.Graphics, points, e.Item.Enabled ? s_accent : s_textMuted);
		}

		protected override void OnRenderSeparator(ToolStripSeparatorRenderEventArgs e) {
			ToolStripItem item = e.Item;
			using (Pen pen = new Pen(s_separator)) {
				// Vertical separators are inset 4 px at top and bottom, and horizontal ones are
				// inset 8 px at the sides.
				if (e.Vertical) {
					int x = item.Width / 2;
					e.Graphics.DrawLine(pen, x, 4, x, item.Height - 4);
					return;
				}
				int y = item.Height / 2;
				e.Graphics.DrawLine(pen, 8, y, item.Width - 8, y);
			}
		}

		protected static void fillRounded(Graphics graphics, Rectangle r, int radius, Color color) {
			if (r.Width > 0 && r.Height > 0) {
				// The diameter is clamped to the shorter side so opposite arcs never overlap.
				// Radius 4 gives 8 on a 112×20 rectangle but 6 on a 6×20 one.
				int diameter = Math.Min(radius * 2, Math.Min(r.Width, r.Height));
				using (GraphicsPath graphicsPath = new GraphicsPath()) {
					graphicsPath.AddArc(r.Left, r.Top, diameter, diameter, 180f, 90f);
					graphicsPath.AddArc(r.Right - diameter, r.Top, diameter, diameter, 270f, 90f);
					graphicsPath.AddArc(r.Right - diameter, r.Bottom - diameter, diameter, diameter, 0f, 90f);
					graphicsPath.AddArc(r.Left, r.Bottom - diameter, diameter, diameter, 90f, 90f);
					graphicsPath.CloseFigure();
					// The smoothing mode is restored afterwards, so the shared Graphics keeps the
					// caller's setting.
					SmoothingMode smoothingMode = graphics.SmoothingMode;
					graphics.SmoothingMode = SmoothingMode.AntiAlias;
					using (SolidBrush brush = new SolidBrush(color)) {
						graphics.FillPath(brush, graphicsPath);
					}
					graphics.SmoothingMode = smoothingMode;
				}
			}
		}

		protected static void drawLines(Graphics graphics, PointF[] points, Color color) {
			SmoothingMode smoothingMode = graphics.SmoothingMode;
			graphics.SmoothingMode = SmoothingMode.AntiAlias;
			// A 1.5 px pen with round caps and joins draws both the arrows and the tick.
			using (Pen pen = new Pen(color, 1.5f)) {
				pen.StartCap = LineCap.Round;
				pen.EndCap = LineCap.Round;
				pen.LineJoin = LineJoin.Round;
				graphics.DrawLines(pen, points);
			}
			graphics.SmoothingMode = smoothingMode;
		}
	}
}
