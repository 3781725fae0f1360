using System;
using System.Collections.Generic;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;

using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;
using DpiUnits = Welvoro.Comm.Gui.DpiUnits;

namespace Welvoro.CoolSim.Forms.Views
{
    /// <summary>
    /// The Power View setting. You decide how many bands to use and where the colors start
    /// and stop; a strip shows you the split before you commit to it.
    /// </summary>
    public class PowerViewEditorView : ViewBase
    {
        const int Edge = 24;
        const int ContentWidth = 372;
        const int SectionGap = 16;
        const int FieldGap = 12;
        const int Indent = 20;

        public PowerViewEditorView(ICommContext context)
            : base(context)
        {
            InitializeComponent();
        }

        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            if (args.CommandName == "UpdateAndShowDialog")
            {
                updateAndShow(args.Data);
            }
        }

        // Data carries Unit, Loads, Scale, Fitted and Fit: the setting and the model
        // around it. Without a scale and a fitted range the dialog is not shown.
        //
        // Apply raises ApplyRange and closes OK; Cancel raises nothing and closes Cancel.
        void updateAndShow(Dictionary<string, object> data)
        {
            object scaleValue;
            object fittedValue;

            if (!data.TryGetValue("Scale", out scaleValue) || !(scaleValue is PowerScale scale)
                || !data.TryGetValue("Fitted", out fittedValue) || !(fittedValue is PowerScale fitted))
            {
                return;
            }

            // Set before any control is filled so the TextChanged, ValueChanged and CheckedChanged
            // handlers do not render a half-filled dialog; render runs once after it is cleared.
            loading = true;

            object unitValue;
            unit = data.TryGetValue("Unit", out unitValue) ? unitValue as string ?? string.Empty : string.Empty;
            this.m_fitted = fitted;
            // A missing or non-list Loads entry becomes an empty list, so the banner and tally
            // never see null.
            this.loads = (data.TryGetValue("Loads", out var loadsValue) ? loadsValue as List<double> : null) ?? new List<double>();

            // Fit unless the data says otherwise.
            object fitValue;
            // A missing Fit entry, or one that is not a bool, counts as fit; only an explicit
            // false selects the custom range.
            var asFit = !data.TryGetValue("Fit", out fitValue) || !(fitValue is bool) || (bool)fitValue;

            // A held custom range does not survive closing the dialog.
            m_heldFrom = null;

            fitRadio.Checked = asFit;
            customRadio.Checked = !asFit;

            subtitle.Text = "Racks are colored by each one's heat load, in " + unit + ".";
            fromLabel.Text = "Fr" + '&' + "om (" + unit + ")";
            toLabel.Text = '&' + "To (" + unit + ")";

            // The custom range when custom is chosen and has bands, else the fitted one. With
            // neither, the boxes go from zero to the single load, or to 10, in five bands.
            var shown = !asFit && scale.Bands >= 2 ? scale : fitted.Bands >= 2 ? fitted : null;

            if (shown != null)
            {
                fromBox.Text = shown.Format(shown.Min);
                toBox.Text = shown.Format(shown.Max);
                // Clamped to the spin's own 2 to 12 range, because NumericUpDown throws when Value
                // is set outside Minimum and Maximum.
                bandsSpin.Value = Math.Max(2, Math.Min(12, shown.Bands));
            }
            else
            {
                const double never = 10;

                // A fitted scale of one band means every rack shares one load, so that load
                // becomes the top; otherwise the top is 10.
                var atTop = fitted.Bands == 1 && fitted.Max > 0 ? fitted.Max : never;

                // N0 in the current culture, so the text parses back with parse below.
                fromBox.Text = 0d.ToString("N0", CultureInfo.CurrentCulture);
                toBox.Text = atTop.ToString("G6", CultureInfo.CurrentCulture);
                bandsSpin.Value = 5;
            }

            loading = false;

            // The only render for this showing before the dialog opens, since every change made
            // while loading was skipped.
            render();

            // The boxes are disabled under fit, so focus goes to the radio there.
            this.ActiveControl = asFit ? fitRadio : fromBox;
            // Modal; this call returns only after Apply or Cancel closes the form.
            ShowDialog();
        }

        bool fit
        {
            get { return fitRadio.Checked; }
        }

        // Parsed in the current culture; text that does not parse reads as NaN.
        static double parse(string text)
        {
            return double.TryParse(text.Trim(),
                NumberStyles.AllowLeadingWhite | NumberStyles.AllowTrailingWhite
                    | NumberStyles.AllowLeadingSign | NumberStyles.AllowDecimalPoint
                    | NumberStyles.AllowThousands | NumberStyles.AllowExponent,
                CultureInfo.CurrentCulture, out var value) ? value : double.NaN;
        }

        double rangeFrom
        {
            get { return parse(fromBox.Text); }
        }

        double rangeTo
        {
            get { return parse(toBox.Text); }
        }

        int bands
        {
            get { return (int)bandsSpin.Value; }
        }

        // Null when the boxes hold a range PowerScale.Custom will build, and always under fit.
        string problem
        {
            get { return fit ? null : Models.PowerScale.Problem(rangeFrom, rangeTo, bands); }
        }

        // What the picture and the counts show: the fitted range under fit; otherwise the custom
        // range asked for, and null while it asks for nothing buildable.
        PowerScale scale
        {
            get { return fit ? m_fitted : problem != null ? null : Models.PowerScale.Custom(rangeFrom, rangeTo, bands); }
        }

        // Every change to anything above comes back here.
        void render()
        {
            if (loading)
            {
                return;
            }

            // Under fit the boxes show the fitted range and cannot be edited.
            toBox.Enabled = bandsSpin.Enabled = !fit;
            fromBox.Enabled = !fit;

            fitNote.Text = fitSummary();

            var wrong = problem;
            // A problem is pinned on From only when From itself is unusable (not a number,
            // infinite or negative); any other problem is shown on To.
            var fromWrong = wrong != null && (double.IsNaN(rangeFrom) || double.IsInfinity(rangeFrom) || rangeFrom < 0);
            var toWrong = wrong != null && !fromWrong;

            markBox(fromBox, fromWrong);
            markBox(toBox, toWrong);

            var shown = scale;

            if (fit)
            {
                rangeNote.ForeColor = DaylightTheme.InkMuted;
                rangeNote.Text = "Where the colors start and stop.";
            }
            else if (wrong != null)
            {
                rangeNote.ForeColor = DaylightTheme.Danger;
                rangeNote.Text = wrong;
            }
            else
            {
                rangeNote.ForeColor = DaylightTheme.InkMuted;
                // shown is never null here, because a null problem under custom means
                // PowerScale.Custom was built.
                rangeNote.Text = "Bands of " + shown.Format(shown.Step) + " " + unit + ".";
            }

            strip.Range = shown;
            renderBanner(shown, wrong);

            // Apply stays disabled exactly while the typed range cannot be built.
            applyButton.Enabled = wrong == null;

            // While the boxes hold something that will not be read, Apply is not marked as
            // primary and nothing is set as the default for Enter to hit.
            DaylightTheme.SetPrimary(applyButton, wrong == null);
            AcceptButton = wrong == null ? applyButton : null;

            layoutContent();
        }

        // What fit gives for the loads as they are now.
        string fitSummary()
        {
            if (m_fitted == null || m_fitted.Bands == 0)
            {
                return "No rack has a heat load yet.";
            }

            switch (m_fitted.Bands)
            {
                case 1: return "Every rack has the same load, " + m_fitted.Format(m_fitted.Max) + " " + unit + ", so there is one color.";
                default: return "Now " + m_fitted.Format(m_fitted.Min) + " – " + m_fitted.Format(m_fitted.Max) + " " + unit + " in " + m_fitted.Bands + " bands, on round numbers.";
            }
        }

        // Only under a custom range can a rack fall outside it; those past either end take
        // that end's colour.
        void renderBanner(PowerScale shown, string wrong)
        {
            if (wrong != null)
            {
                // No scale yet, so there are no counts to show.
                banner.Set(MessageIcon.Warning, false, "Fix the range to apply it", wrong);
                return;
            }

            var withLoad = 0;

            foreach (var load in loads)
            {
                // Zero or negative loads count as no load and show grey.
                if (load > 0)
                {
                    withLoad++;
                }
            }

            if (withLoad == 0)
            {
                banner.Set(MessageIcon.Info, false, "No rack has a heat load yet", "Racks show grey until one has a heat load.");
                return;
            }

            if (fit)
            {
                banner.Set(MessageIcon.Info, false, "Fits all " + racks(withLoad), "Follows changes to rack loads while Power View is on.");
                return;
            }

            // grey counts racks with no load; coolest and hottest count racks below Min and above
            // Max, which take the end colours.
            shown.Tally(loads, out int grey, out int coolest, out int hottest);

            var clamped = coolest + hottest;

            if (clamped == 0)
            {
                banner.Set(MessageIcon.Info, false, "All " + racks(withLoad) + " are in this range", "Racks with no heat load show grey.");
                return;
            }

            // The wording depends on which ends were passed, so it names only the side or sides
            // that occur.
            var whichWay = coolest > 0 && hottest > 0 ? "Racks below it take the lowest band's color and racks above it the highest."
                : coolest > 0 ? "They take the lowest band's color."
                : "They take the highest band's color.";

            banner.Set(MessageIcon.Warning, false,
                clamped.ToString("N0") + " of " + racks(withLoad) + " are outside this range",
                whichWay + " The key shows those bands as open-ended.");
        }

        static string racks(int n)
        {
            // One rack takes the singular form, so 1 gives "1 rack with a heat load" and 3 gives
            // "3 racks with a heat load".
            return n.ToString("N0") + (n == 1 ? " rack with a heat load" : " racks with a heat load");
        }

        static void markBox(TextBox box, bool wrong)
        {
            box.BackColor = wrong ? DaylightTheme.InvalidTint : DaylightTheme.Surface;
        }

        int px(int logical)
        {
            return DpiUnits.Px(this, logical);
        }

        void layoutContent()
        {
            var edge = px(Edge);
            var column = px(ContentWidth);
            var indent = px(Indent);

            SuspendLayout();

            var y = edge;

            titleLabel.SetBounds(edge, y, column, titleLabel.PreferredHeight);
            y = titleLabel.Bottom + px(2);

            subtitle.SetBounds(edge, y, column, subtitle.GetPreferredSize(new Size(column, 0)).Height);
            y = subtitle.Bottom + px(SectionGap);

            fitRadio.SetBounds(edge, y, column, fitRadio.GetPreferredSize(Size.Empty).Height);
            y = fitRadio.Bottom;
            fitNote.SetBounds(edge + indent, y + px(2), column - indent, fitNote.GetPreferredSize(new Size(column - indent, 0)).Height);
            y = fitNote.Bottom + px(FieldGap);

            customRadio.SetBounds(edge, y, column, customRadio.GetPreferredSize(Size.Empty).Height);
            y = customRadio.Bottom + px(6);

            // The three fields share the width evenly and keep their own heights.
            var gap = px(FieldGap);
            // Three fields and two gaps share the indented column; at 96 dpi, (372 − 20 − 2 × 12)
            // / 3 gives 109 pixels each.
            var width = (column - indent - 2 * gap) / 3;
            var x = edge + indent;
            var rowBottom = y;

            foreach (var (label, control) in new (Label, Control)[]
            {
                (fromLabel, fromBox), (toLabel, toBox), (bandsLabel, bandsSpin)
            })
            {
                label.SetBounds(x, y, width, label.PreferredHeight);
                // The control keeps its own height, so the NumericUpDown and TextBox heights are
                // never forced.
                control.SetBounds(x, label.Bottom + px(4), width, control.Height);
                // The row ends at its tallest control, so the note below clears all three.
                rowBottom = Math.Max(rowBottom, control.Bottom);
                x += width + gap;
            }

            rangeNote.SetBounds(edge + indent, rowBottom + px(2), column - indent, rangeNote.PreferredHeight);
            y = rangeNote.Bottom + px(SectionGap);

            strip.SetBounds(edge, y, column, strip.Wanted);
            y = strip.Bottom + px(SectionGap);

            // The banner is at least a strong heading and two lines of body text, and never
            // shrinks while the dialog is open, so the form does not jump as the message changes.
            var minimum = px(FieldGap) * 2 + DaylightTheme.Strong.Height + px(2) + 2 * DaylightTheme.Body.Height;
            // Grows only, so a shorter message keeps the earlier height while the dialog is open.
            m_bannerHeight = Math.Max(m_bannerHeight, Math.Max(minimum, banner.PreferredHeight(column)));

            banner.SetBounds(edge, y, column, m_bannerHeight);
            y = banner.Bottom + edge;

            var clientSize = new Size(column + 2 * edge, y + footer.Height);

            // Assigned only when it differs, so a render that changes nothing does not resize the
            // form.
            if (ClientSize != clientSize)
            {
                ClientSize = clientSize;
            }

            ResumeLayout(true);
        }

        // Data carries only what the operator sets.
        void applyButton_Click(object sender, EventArgs e)
        {
            if (problem != null)
            {
                // The button is disabled while this is so; this recomputes rather than trusting
                // the control to be right.
                render();
                return;
            }

            // Fit alone is sent under fit; Min, Max and Bands are added only for a custom range.
            var data = new Dictionary<string, object> { { "Fit", fit } };

            if (!fit)
            {
                data["Min"] = rangeFrom;
                data["Max"] = rangeTo;
                data["Bands"] = bands;
            }

            // The range is sent before the dialog closes, while its controls still hold the
            // values.
            FireViewPropertyChanged(this, CreateCommandEventArgs("ApplyRange", data));

            DialogResult = DialogResult.OK;
            Close();
        }

        void changed(object sender, EventArgs e)
        {
            render();
        }

        void fitRadio_CheckedChanged(object sender, EventArgs e)
        {
            // A custom range typed by hand is held while fit shows the fitted one, and put back
            // when custom is chosen again.
            if (!loading && m_fitted != null && m_fitted.Bands >= 2)
            {
                // Held true so the text and value changes below do not render one box at a time.
                loading = true;

                if (fit)
                {
                    // The typed text is kept as text, so an unparsable entry comes back exactly as
                    // it was.
                    m_heldFrom = fromBox.Text;
                    m_heldTo = toBox.Text;
                    m_heldBands = bandsSpin.Value;

                    fromBox.Text = m_fitted.Format(m_fitted.Min);
                    toBox.Text = m_fitted.Format(m_fitted.Max);
                    bandsSpin.Value = Math.Max(2, Math.Min(12, m_fitted.Bands));
                }
                else if (m_heldFrom != null)
                {
                    fromBox.Text = m_heldFrom;
                    toBox.Text = m_heldTo;
                    // m_heldBands came from the spin itself, so it is already inside 2 to 12.
                    bandsSpin.Value = m_heldBands;
                }

                loading = false;
            }

            // Runs after the swap so the note, strip and banner reflect the new mode.
            render();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        static Label fieldLabel(string name, string text)
        {
            return new Label { Name = name, Text = text, AutoSize = false, AutoEllipsis = true,
                Font = DaylightTheme.Strong, UseMnemonic = true };
        }

        // Not UseMnemonic, so an & in the text is shown as it is.
        static Label noteLabel(string name)
        {
            return new Label { Name = name, AutoSize = false, ForeColor = DaylightTheme.InkMuted, UseMnemonic = false };
        }

        void InitializeComponent()
        {
            components = new System.ComponentModel.Container();

            SuspendLayout();

            AutoScaleDimensions = new SizeF(96F, 96F);
            AutoScaleMode = AutoScaleMode.Dpi;
            Font = DaylightTheme.Body;
            BackColor = DaylightTheme.Surface;
            Text = "Power View";
            Name = "PowerViewEditorView";

            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowIcon = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;

            titleLabel = new Label { Name = "titleLabel", Text = "Power View range",
                AutoSize = false, AutoEllipsis = true, Font = DaylightTheme.Title, UseMnemonic = false };

            subtitle = new Label { Name = "subtitle", AutoSize = false,
                ForeColor = DaylightTheme.InkSecondary, UseMnemonic = false };

            fitRadio = new RadioButton { Name = "fitRadio",
                Text = "&Fit the racks in this model", Font = DaylightTheme.Strong, UseMnemonic = true };
            fitRadio.CheckedChanged += fitRadio_CheckedChanged;

            fitNote = noteLabel("fitNote");

            customRadio = new RadioButton { Name = "customRadio",
                Text = "&Set the range", Font = DaylightTheme.Strong, UseMnemonic = true };
            customRadio.CheckedChanged += changed;

            fromLabel = fieldLabel("fromLabel", "Fr" + '&' + "om");
            fromBox = new TextBox { Name = "fromBox", TextAlign = HorizontalAlignment.Right };
            fromBox.TextChanged += changed;

            toLabel = fieldLabel("toLabel", '&' + "To");
            toBox = new TextBox { Name = "toBox", TextAlign = HorizontalAlignment.Right };
            toBox.TextChanged += changed;

            bandsLabel = fieldLabel("bandsLabel", '&' + "Bands");
            // Left-aligned: Mono draws no text in a right-aligned NumericUpDown.
            bandsSpin = new NumericUpDown { Name = "bandsSpin",
                Minimum = 2, Maximum = 12,
                Value = 5 };
            bandsSpin.ValueChanged += changed;

            rangeNote = noteLabel("rangeNote");
            rangeNote.AutoEllipsis = true;

            strip = new ScaleStrip { Name = "strip" };
            banner = new StatusBanner { Name = "banner" };

            footer = new DialogFooter();

            applyButton = new Button { Name = "applyButton", Text = "Apply", UseVisualStyleBackColor = false };
            applyButton.Click += applyButton_Click;

            cancelButton = new Button { Name = "cancelButton", Text = "Cancel",
                UseVisualStyleBackColor = false, DialogResult = DialogResult.Cancel };

            footer.Add(applyButton);
            footer.Add(cancelButton);
            footer.Arrange(new[] { applyButton, cancelButton }, this);

            Control[] content =
            {
                titleLabel, subtitle, fitRadio, fitNote, customRadio, fromLabel, fromBox,
                toLabel, toBox, bandsLabel, bandsSpin, rangeNote, strip, banner
            };

            for (var i = 0; i < content.Length; i++)
            {
                content[i].TabIndex = i;
            }

            footer.TabIndex = content.Length;

            Controls.AddRange(content);
            Controls.Add(footer);

            ClientSize = new Size(Edge * 2 + ContentWidth, 480);

            ResumeLayout(false);
        }

        #region Scale strip

        // A strip of the band colours, with a label under every band edge that has room for one.
        sealed class ScaleStrip : Control
        {
            Models.PowerScale m_scale;

            public ScaleStrip()
            {
                SetStyle(ControlStyles.UserPaint | ControlStyles.ResizeRedraw
                    | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer, true);
                // The strip only shows the scale, so it never takes focus or a tab stop.
                SetStyle(ControlStyles.Selectable, false);
                TabStop = false;
            }

            public PowerScale Range
            {
                get { return m_scale; }
                set
                {
                    m_scale = value;
                    Invalidate();
                }
            }

            // The height of the colour swatch.
            public int SwatchHeight
            {
                get { return DpiUnits.Px(this, 16); }
            }

            // The swatch, four pixels of air and a line of Data text.
            public int Wanted
            {
                get { return SwatchHeight + DpiUnits.Px(this, 4) + DaylightTheme.Data.Height; }
            }

            protected override void OnPaint(PaintEventArgs e)
            {
                var g = e.Graphics;
                g.Clear(DaylightTheme.Surface);

                var width = ClientSize.Width;
                var swatch = SwatchHeight;

                // A null scale comes from an unbuildable custom range; zero bands means no loads
                // were fitted.
                if (m_scale == null || m_scale.Bands < 1)
                {
                    // No scale: an empty outline.
                    using (var pen = new Pen(DaylightTheme.Hairline))
                    {
                        g.DrawRectangle(pen, 0, 0, width - 1, swatch - 1);
                    }
                    return;
                }

                var bands = m_scale.Bands;

                // Integer edges and widths that tile exactly: band i spans [i * width / bands,
                // (i + 1) * width / bands), and the last edge is the full width.
                for (var i = 0; i < bands; i++)
                {
                    // Integer division spreads the remainder across bands. For width 372 in 5
                    // bands the edges are 0, 74, 148, 223, 297 and 372, so the bands always reach
                    // the full width.
                    var left = i * width / bands;
                    var right = (i + 1) * width / bands;

                    using (var fill = new SolidBrush(m_scale.ColorOf(i)))
                    {
                        // Every band but the last is drawn one pixel short, which leaves a
                        // one-pixel gap of background between neighbours.
                        g.FillRectangle(fill, left, 0, right - left - (i < bands - 1 ? 1 : 0), swatch);
                    }
                }

                var textTop = swatch + DpiUnits.Px(this, 4);
                var gap = DpiUnits.Px(this, 8);
                // Starting at int.MinValue lets the first label always pass the overlap test.
                var rightEdge = int.MinValue;

                // Bands + 1 labels, one for each edge including both ends.
                for (var step = 0; step <= bands; step++)
                {
                    // The final edge shows Max; every other edge shows that band's lower bound.
                    var text = m_scale.Format(step == bands ? m_scale.Max : m_scale.Lower(step));

                    var textWidth = TextRenderer.MeasureText(g, text, DaylightTheme.Data,
                        Size.Empty, TextFormatFlags.NoPadding).Width;

                    // Centred under its edge, pulled back in at the ends so nothing is clipped.
                    var left = Math.Max(0, Math.Min(width - textWidth, step * width / bands - textWidth / 2));

                    // An inner label that would run into the last one, which sits at the right end.
                    var crowdsLast = step < bands && left + textWidth + gap > width
                        - TextRenderer.MeasureText(g, m_scale.Format(m_scale.Max), DaylightTheme.Data,
                            Size.Empty, TextFormatFlags.NoPadding).Width;

                    // A label that would run into the one before is left out; the first one is
                    // drawn even when it crowds the last.
                    if (left >= rightEdge + gap && (!crowdsLast || step <= 0))
                    {
                        TextRenderer.DrawText(g, text, DaylightTheme.Data, new Point(left, textTop), DaylightTheme.InkSecondary,
                            TextFormatFlags.NoPrefix | TextFormatFlags.NoPadding);
                        // Only drawn labels move the edge, so a skipped label does not push later
                        // ones further out.
                        rightEdge = left + textWidth;
                    }
                }
            }
        }

        #endregion

        #region Ivars

        System.ComponentModel.IContainer components;
        Label titleLabel;
        Label subtitle;
        RadioButton fitRadio;
        Label fitNote;
        RadioButton customRadio;
        Label fromLabel;
        TextBox fromBox;
        Label toLabel;
        TextBox toBox;
        Label bandsLabel;
        NumericUpDown bandsSpin;
        Label rangeNote;
        ScaleStrip strip;
        StatusBanner banner;
        DialogFooter footer;
        Button applyButton;
        Button cancelButton;

        // The unit, the fitted range and the loads the dialog was shown with.
        string unit = string.Empty;
        Models.PowerScale m_fitted;
        List<double> loads = new List<double>();

        // True while the boxes are filled in code, so render and the radio handler leave them alone.
        bool loading;

        // The custom range as it was before the last flip to Fit.
        string m_heldFrom;
        string m_heldTo;
        decimal m_heldBands;

        // The tallest the banner has been, so it never shrinks.
        int m_bannerHeight;
        #endregion
    }
}
