/*
 * Shows a color as a clickable swatch and a hex text box, and keeps the color itself in a hidden
 * four-input FloatCtrl. RealColor converts between that editor's values and a Color. Three paths
 * change the color: edits in the editor go through m_floatCtrl_OnValueChanged, while hex entry and
 * the color dialog both go through setColor. Each path refreshes the swatch and hex text with
 * UpdateButtonColor and then raises OnColorValueChanged. current() reads the editor's values and
 * is the one source the other methods use for the color.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.UserControls
{
    public partial class ColorPicker : UserControl
    {
        /// <summary>
        /// The editor stays hidden, but its values are the stored color: current() reads them and
        /// setColor writes them.
        /// </summary>
        public FloatCtrl Editor => m_floatCtrl;

        /// <summary>
        /// Raised after an editor change, a committed hex entry that differs from the current
        /// color, or an accepted dialog color.
        /// </summary>
        public event Welvoro.Comm.Gui.UserControls.ColorValueChanged OnColorValueChanged;

        /// <summary>A small rounded swatch that shows the color and the alpha checker.</summary>
        private class ColorSwatch : Control
        {
            /// <summary>
            /// The setter invalidates, so each assignment repaints the swatch.
            /// </summary>
            public Color Color { get => m_color; set { m_color = value; Invalidate(); } }
            private Color m_color = Color.White;
            /// <summary>
            /// True while the mouse is over the swatch; it picks the accent border.
            /// </summary>
            private bool m_hot;

            public ColorSwatch()
            {
                // All drawing happens in OnPaint and is double buffered; Selectable and TabStop
                // let the swatch take keyboard focus.
                SetStyle(ControlStyles.UserPaint | ControlStyles.Selectable |
                         ControlStyles.ResizeRedraw | ControlStyles.AllPaintingInWmPaint |
                         ControlStyles.OptimizedDoubleBuffer, true);
                Cursor = Cursors.Hand;
                TabStop = true;
            }

            protected override void OnPaint(PaintEventArgs e)
            {
                Graphics g = e.Graphics;
                // Clearing to the parent's back color makes the corners outside the rounded path
                // blend in; the theme surface is used when there is no parent.
                g.Clear(Parent?.BackColor ?? DaylightTheme.Surface);
                g.SmoothingMode = SmoothingMode.AntiAlias;
                using (var path = DaylightTheme.RoundedRectangle(new Rectangle(0, 0, Width - 1, Height - 1), 4))
                {
                    // The checkerboard is drawn only for translucent colors, where it shows
                    // through the fill.
                    if (m_color.A < 255)
                    {
                        // checkerboard behind the translucent color
                        using (var checker = new HatchBrush(HatchStyle.LargeCheckerBoard, DaylightTheme.Well, DaylightTheme.Surface))
                            g.FillPath(checker, path);
                    }
                    // When disabled the alpha is divided by three, e.g. 255 becomes 85, which
                    // fades the fill.
                    using (var fill = new SolidBrush(Enabled ? m_color : Color.FromArgb(m_color.A / 3, m_color)))
                        g.FillPath(fill, path);
                    // The border is a hairline when disabled, accent when hovered or focused, and
                    // plain otherwise; it is 2 px only when focused with focus cues shown.
                    using (var border = new Pen(!Enabled ? DaylightTheme.Hairline
                        : (m_hot || Focused) ? DaylightTheme.Accent : DaylightTheme.Border, Focused && ShowFocusCues ? 2 : 1))
                        g.DrawPath(border, path);
                }
            }

            protected override void OnMouseEnter(EventArgs e)
            {
                base.OnMouseEnter(e);
                m_hot = true;
                Invalidate();
            }

            protected override void OnMouseLeave(EventArgs e)
            {
                base.OnMouseLeave(e);
                m_hot = false;
                Invalidate();
            }

            protected override void OnGotFocus(EventArgs e)
            {
                base.OnGotFocus(e);
                Invalidate();
            }

            protected override void OnLostFocus(EventArgs e)
            {
                base.OnLostFocus(e);
                Invalidate();
            }

            protected override void OnKeyDown(KeyEventArgs e)
            {
                base.OnKeyDown(e);
                // Space or an unmodified Enter acts as a click, which opens the dialog through
                // m_swatch_Click.
                if (e.KeyCode == Keys.Space || (e.KeyCode == Keys.Return && e.Modifiers == 0))
                {
                    e.Handled = true;
                    OnClick(EventArgs.Empty);
                }
            }

            /// <summary>
            /// Declaring Return an input key makes it reach OnKeyDown instead of being taken as a
            /// dialog key.
            /// </summary>
            protected override Boolean IsInputKey(Keys keyData)
            {
                return keyData == Keys.Return || base.IsInputKey(keyData);
            }
        }

        /// <summary>
        /// The designer's table is hidden, so only the swatch-and-hex row built here is visible,
        /// and the control takes that row's preferred size.
        /// </summary>
        public ColorPicker()
        {
            InitializeComponent();
            m_floatCtrl.AutoSize = true;
            m_floatCtrl.NumInputs = 4;
            m_floatCtrl.OnValueChanged += m_floatCtrl_OnValueChanged;
            tableLayoutPanel1.Visible = false;

            // A palette row: swatch button and hex field.
            m_swatch = new ColorSwatch { Size = new Size(36, 23), Margin = new Padding(0, 0, 6, 0), TabIndex = 0 };
            m_swatch.Click += m_swatch_Click;
            // MaxLength 9 allows a '#' plus eight hex digits, and typed letters are upper-cased.
            m_hex = new TextBox { Width = 88, Margin = new Padding(0), TabIndex = 1,
                CharacterCasing = CharacterCasing.Upper, MaxLength = 9 };
            m_hex.KeyDown += m_hex_KeyDown;
            // Leaving the box commits with leaving set, so malformed text reverts instead of being
            // flagged.
            m_hex.Leave += (a, b) => commitHex(leaving: true);

            m_row = new FlowLayoutPanel { AutoSize = true, AutoSizeMode = AutoSizeMode.GrowAndShrink,
                FlowDirection = FlowDirection.LeftToRight, WrapContents = false,
                Margin = new Padding(0), Padding = new Padding(0, 1, 0, 1), Location = Point.Empty };
            m_row.Controls.Add(m_swatch);
            m_row.Controls.Add(m_hex);
            Controls.Add(m_row);

            m_tip = new ToolTip();
            DaylightToolTip.Style(m_tip);
            m_tip.SetToolTip(m_swatch, "Choose a color");
            m_tip.SetToolTip(m_hex, "Hex color, like #1565C0");

            AutoScaleMode = AutoScaleMode.None;
            Size = m_row.PreferredSize;
            // Syncs the swatch and hex text with the editor's starting values.
            UpdateButtonColor();
        }

        private void m_floatCtrl_OnValueChanged()
        {
            UpdateButtonColor();
            OnColorValueChanged?.Invoke();
        }

        protected override void OnVisibleChanged(EventArgs e)
        {
            base.OnVisibleChanged(e);
        }

        protected override void OnEnabledChanged(EventArgs e)
        {
            base.OnEnabledChanged(e);
            // Repaints the swatch so it switches between its faded and normal look.
            m_swatch.Invalidate();
        }

        /// <summary>
        /// Also resets the hex box background, which clears the invalid tint commitHex may have
        /// set.
        /// </summary>
        public void UpdateButtonColor()
        {
            Color color = current();
            m_swatch.Color = color;
            m_hex.Text = ColorHex.Format(color);
            m_hex.BackColor = SystemColors.Window;
        }

        /// <summary>The edited values as a color; opaque white for an incomplete value set.</summary>
        private Color current()
        {
            List<Double> values = m_floatCtrl.Values;
            // A null list or fewer than three values yields white; with two values, for example,
            // the swatch shows white.
            return values != null && values.Count >= 3 ? RealColor.GetAsSystemColor(values) : Color.White;
        }

        private void setColor(Color color)
        {
            // Writes the converted values into the editor before refreshing, so current() already
            // returns the new color.
            m_floatCtrl.Values = RealColor.GetFromSystemColor(color);
            UpdateButtonColor();
            OnColorValueChanged?.Invoke();
        }

        private void m_hex_KeyDown(Object sender, KeyEventArgs e)
        {
            // Only an unmodified Enter commits; suppressing the key press keeps it from reaching
            // the text box, and SelectAll lets the next typing replace the entry.
            if (e.KeyCode == Keys.Return && e.Modifiers == Keys.None)
            {
                e.SuppressKeyPress = true;
                commitHex(leaving: false);
                m_hex.SelectAll();
            }
        }

        /// <summary>Applies a well-formed hex, or reformats it when it matches the current color. On
        /// leave a malformed entry reverts silently; on Enter it is marked invalid instead.</summary>
        private void commitHex(Boolean leaving)
        {
            Color currentColor = current();
            // The current alpha is passed to the parser along with the text.
            if (ColorHex.TryParse(m_hex.Text, currentColor.A, out Color parsed))
            {
                // ARGB integers are compared; if they are equal, the text is rewritten in the
                // standard format and no event fires.
                if (parsed.ToArgb() != currentColor.ToArgb()) setColor(parsed);
                else { m_hex.Text = ColorHex.Format(currentColor); m_hex.BackColor = SystemColors.Window; }
            }
            else if (!leaving)
            {
                // The entered text is kept and tinted; the next UpdateButtonColor restores the
                // window color.
                m_hex.BackColor = Color.FromArgb(253, 236, 234); // the theme's invalid/ill-posed wash
            }
            else UpdateButtonColor();
        }

        public virtual void OpenDialog()
        {
            var dlg = new ColorDialog();
            dlg.AllowFullOpen = true;
            dlg.FullOpen = true;
            dlg.ShowHelp = false;
            Color color = current();
            // ColorDialog has no alpha, so it gets the opaque color and the old alpha is put back
            // on the result.
            dlg.Color = Color.FromArgb(255, color);
            // Cancel leaves the color unchanged.
            if (dlg.ShowDialog(FindForm()) == DialogResult.OK)
                setColor(Color.FromArgb(color.A, dlg.Color)); // keep the edited alpha
        }

        private void m_swatch_Click(object sender, EventArgs e)
        {
            OpenDialog();
        }
    }
}
