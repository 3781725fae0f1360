using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;
using DpiUnits = Welvoro.Comm.Gui.DpiUnits;

namespace Welvoro.CoolSim.Forms.Views {

  /// <summary>
  /// Smart Measure: the distance between two objects picked in the 3D view.
  /// </summary>
  public class SmartMeasureView : ViewBase {

    #region Fields

    // Logical pixels throughout. Edge is the margin around the content; SectionGap is the
    // air between the object rows and the result.
    private const int Edge = 24;
    private const int ContentWidth = 340;
    private const int SectionGap = 16;
    private const int Pad = 10;
    private const int CaptionWidth = 44;

    private const string GapNote = "The shortest gap between their sides. A click on the room picks its wall, floor or ceiling.";
    private const string CornerNote = "From the corner nearest each click. On the room, from the point clicked on its wall, floor or ceiling.";

    private System.ComponentModel.IContainer components;
    private Label titleLabel;
    private Label subtitle;
    private RadioButton gapRadio;
    private RadioButton cornerRadio;
    private Label modeNote;
    private readonly Panel[] rows = new Panel[2];
    private readonly Label[] captions = new Label[2];
    private readonly Label[] names = new Label[2];
    private readonly Label[] details = new Label[2];
    private readonly LinkLabel[] changes = new LinkLabel[2];
    private Panel resultPanel;
    private Label distanceLabel;
    private Label axesLabel;
    private Label statusLabel;
    private DialogFooter footer;
    private LinkLabel copyLink;
    private Button startOverButton;
    private Button closeButton;

    // The big size that emphasises the result.
    private Font m_bigFont;

    // What is shown, and what the controls read back from.
    private SmartMeasureModel.Reading m_reading;
    private string m_copied;

    // Set while render() pushes a state in, so that the radio buttons clearing or
    // checking do not read as the user choosing a mode again and again.
    private bool m_loading;

    #endregion

    #region Constructors

    public SmartMeasureView(ICommContext context)
        : base(context) {
      InitializeComponent();
    }

    #endregion

    #region Dialog presentation

    /// <summary>
    /// The dialog opens beside the view (see ViewBase.OpensBeside).
    /// </summary>
    protected override bool OpensBeside => true;

    #endregion

    #region ViewBase overrides

    public override void HandleCommandEvent(IModel sender, CommandEventArgs args) {
      // The controller may call from another thread: marshal onto the thread that owns the form.
      if (InvokeRequired) {
        // Re-enters this same method on the UI thread and returns at once. The work is queued, so
        // the caller does not wait for the dialog to update.
        BeginInvoke(new Action(() => HandleCommandEvent(sender, args)));
        return;
      }

      switch (args.CommandName) {
        case "UpdateAndShowDialog":
          // A missing or wrongly typed "Reading" leaves the dialog showing what it had, but it is
          // still brought forward.
          if (args.Data.TryGetValue("Reading", out object pending)) {
            if (pending is SmartMeasureModel.Reading reading) {
              render(reading);
            }
          }
          if (Visible) {
            Activate();
          } else {
            base.Show();
          }
          break;

        case "ReloadData":
          // "ReloadData" only refreshes the content. Unlike "UpdateAndShowDialog", it never shows
          // or activates the dialog.
          if (!IsDisposed && args.Data.TryGetValue("Reading", out object current)
              && current is SmartMeasureModel.Reading reload) {
            render(reload);
          }
          break;

        case "CloseTool":
          if (!IsDisposed) {
            Close();
          }
          break;
      }
    }

    /// <summary>The reading on screen now.</summary>
    public SmartMeasureModel.Reading Shown => m_reading;

    #endregion

    #region View methods

    private void render(SmartMeasureModel.Reading r) {
      m_reading = r;

      // The flag must be set before either assignment. Setting Checked on one radio clears the
      // other, and both CheckedChanged events would otherwise send a "Mode" command back to the
      // controller.
      m_loading = true;
      gapRadio.Checked = !r.Corners;
      cornerRadio.Checked = r.Corners;
      m_loading = false;
      modeNote.Text = r.Corners ? CornerNote : GapNote;

      for (int slot = 0; slot < 2; slot++) {
        bool first = slot == 0;
        string name = first ? r.FromName : r.ToName;
        string at = first ? r.FromAt : r.ToAt;

        // The row that will take the next pick is highlighted; once both are there, none.
        bool armed = r.Armed == slot;
        rows[slot].BackColor = armed ? DaylightTheme.AccentDim : DaylightTheme.Surface;
        if (armed) {
          names[slot].Text = name == null
              ? (first ? "Click the first object" : "Click the second object")
              : (first ? "Click a new first object" : "Click a new second object");
          names[slot].Font = DaylightTheme.Strong;
          names[slot].ForeColor = DaylightTheme.Accent;
          // A note from the model, a warning, takes the place of the "Now …" line. The change link
          // is hidden because this row is already waiting for a click.
          details[slot].Text = r.Note ?? (name == null ? string.Empty : "Now " + name);
          details[slot].ForeColor = r.Note != null ? DaylightTheme.Warning : DaylightTheme.InkSecondary;
          changes[slot].Visible = false;
        } else {
          names[slot].Text = name ?? "Not picked yet";
          names[slot].Font = DaylightTheme.Body;
          names[slot].ForeColor = name == null ? DaylightTheme.InkMuted : DaylightTheme.Ink;
          details[slot].Text = at == null ? string.Empty : "at " + at;
          details[slot].ForeColor = DaylightTheme.InkSecondary;
          // "Change" is offered only for a slot that already holds an object.
          changes[slot].Visible = name != null;
        }
      }

      if (r.HasResult) {
        distanceLabel.Font = m_bigFont;
        distanceLabel.ForeColor = DaylightTheme.Ink;
        distanceLabel.Text = r.Distance + " " + r.Unit;
        axesLabel.Text = "X " + r.Dx + "  ·  Y (height) " + r.Dy + "  ·  Z " + r.Dz + " " + r.Unit;
        statusLabel.Text = r.Touching ? (r.Corners ? "The two points are the same." : "They touch or overlap.")
            : (r.Armed == -1 ? "Click again to start a new measurement." : string.Empty);
      } else {
        distanceLabel.Font = DaylightTheme.Body;
        distanceLabel.ForeColor = DaylightTheme.InkMuted;
        distanceLabel.Text = "The distance shows here once both are picked.";
        axesLabel.Text = string.Empty;
        statusLabel.Text = string.Empty;
      }

      copyLink.Enabled = r.HasResult;
      // Shows "Copied" only while the current reading's clipboard text equals what was last
      // copied, so any new result turns the link back to "Copy".
      copyLink.Text = r.HasResult && r.Clipboard == m_copied ? "Copied" : "Copy";

      // Texts and the "Change" link's visibility change above, so the rows and the dialog are
      // sized again.
      layoutContent();
    }

    private int px(int logical) => DpiUnits.Px(this, logical);

    /// <summary>
    /// Lays the whole dialog out to the width of the content, then resizes it to fit.
    /// Every location is accumulated downwards and the client area is then sized to the
    /// result.
    /// </summary>
    private void layoutContent() {
      int e = px(Edge);
      int contentW = px(ContentWidth);
      int p = px(Pad);

      SuspendLayout();

      int y = e;
      titleLabel.SetBounds(e, y, contentW, titleLabel.PreferredHeight);
      y = titleLabel.Bottom + px(2);
      subtitle.SetBounds(e, y, contentW, subtitle.PreferredHeight);
      // 2 * Edge / 3 is integer arithmetic in logical pixels: 2 * 24 / 3 = 16, which is then
      // scaled.
      y = subtitle.Bottom + px(2 * Edge/3);

      Size gapR = gapRadio.GetPreferredSize(Size.Empty);
      gapRadio.SetBounds(e, y, gapR.Width, gapR.Height);
      Size cornR = cornerRadio.GetPreferredSize(Size.Empty);
      cornerRadio.SetBounds(gapRadio.Right + px(16), y, cornR.Width, cornR.Height);
      y = Math.Max(gapRadio.Bottom, cornerRadio.Bottom) + px(2);

      // Reserves room for the taller of the two notes, so switching mode changes only the text and
      // never moves the rows below it. With no height limit, MeasureText wraps each note to
      // contentW and returns the wrapped height.
      int noteLeft = Math.Max(measure(GapNote, contentW), measure(CornerNote, contentW));
      modeNote.SetBounds(e, y, contentW, noteLeft);
      y = modeNote.Bottom + px(12);

      // Rows and the result panel reach Pad beyond the content on each side (left at e - p), so
      // their text lines up with the labels above. 340 + 2 * 10 = 360 logical.
      int sectionWidth = contentW + 2 * p;
      int captionW = px(CaptionWidth);
      // A label is laid out for a font's height plus its own margin: Mono draws no text in a
      // label no taller than its font.
      int tall(Label label, Font font) => font.Height + label.PreferredHeight - label.Font.Height;

      for (int slot = 0; slot < 2; slot++) {
        Panel row = rows[slot];
        int change = changes[slot].GetPreferredSize(Size.Empty).Width;
        // The name is narrowed so it stops px(8) short of the "Change" link. The detail line below
        // it uses the full width, because the link sits only on the name's line.
        int detailW = sectionWidth - 2 * p - captionW - change - px(8);

        captions[slot].SetBounds(p, p, captionW, tall(captions[slot], DaylightTheme.Strong));
        names[slot].SetBounds(p + captionW, p, detailW, tall(names[slot], DaylightTheme.Strong));
        changes[slot].SetBounds(sectionWidth - p - change, p, change, tall(changes[slot], DaylightTheme.Body));
        details[slot].SetBounds(p + captionW, names[slot].Bottom + px(2), sectionWidth - 2 * p - captionW, tall(details[slot], DaylightTheme.Body));
        // Row height follows its contents: Pad, name, 2, detail, Pad.
        row.SetBounds(e - p, y, sectionWidth, details[slot].Bottom + p);

        y = row.Bottom + px(2);
      }

      // Undoes the px(2) added after the last row, so the gap before the result is exactly
      // SectionGap.
      y += px(SectionGap) - px(2);

      // The distance is the answer, so it is bigger than anything else in the panel, with
      // its own background behind it.

      int pad = px(12);

      distanceLabel.SetBounds(pad, pad, sectionWidth - 2 * pad, tall(distanceLabel, m_bigFont));
      axesLabel.SetBounds(pad, distanceLabel.Bottom + px(2), sectionWidth - 2 * pad, tall(axesLabel, DaylightTheme.Data));
      statusLabel.SetBounds(pad, axesLabel.Bottom + px(6), sectionWidth - 2 * pad, tall(statusLabel, DaylightTheme.Body));
      resultPanel.SetBounds(e - p, y, sectionWidth, statusLabel.Bottom + pad);

      y = resultPanel.Bottom + e;

      // Everything above is in the width of the content; the dialog is that plus one Edge
      // each side and the height of the footer.

      int footerHeight = footer.Height;
      // For example, at 96 dpi the width is 340 + 2 * 24 = 388, matching the starting size in
      // InitializeComponent.
      Size clientSize = new Size(contentW + 2 * e, y + footerHeight);
      // Assigned only when it differs, because resizing the client area triggers a layout pass and
      // repaint.
      if (ClientSize != clientSize) {
        ClientSize = clientSize;
      }

      ResumeLayout(performLayout: true);
    }

    private int measure(string text, int width) =>
        TextRenderer.MeasureText(text, modeNote.Font,
            new Size(width, 0), TextFormatFlags.WordBreak).Height;

    protected override void OnLoad(EventArgs e) {
      base.OnLoad(e);

      // Colours are applied here rather than in InitializeComponent. OnLoad also lays out once
      // before the first reading arrives.
      foreach (LinkLabel link in new[] { changes[0], changes[1], copyLink }) {
        link.LinkColor = DaylightTheme.Accent;
        link.ActiveLinkColor = DaylightTheme.AccentHover;
        link.DisabledLinkColor = DaylightTheme.InkMuted;
        link.LinkBehavior = LinkBehavior.HoverUnderline;
      }

      layoutContent();
    }

    protected override void OnFormClosed(FormClosedEventArgs e) {
      // Tells the controller the dialog is gone however it was closed: by the button, the title
      // bar or "CloseTool".
      FireViewPropertyChanged(this, CreateCommandEventArgs("Close", new Dictionary<string, object>()));
      base.OnFormClosed(e);
    }

    #endregion

    #region UI event handlers

    private void mode_CheckedChanged(object sender, EventArgs e) {
      if (m_loading) {
        return;
      }
      // Checking this radio unchecks the other one too, and the handler then runs for both.
      if (((RadioButton)sender).Checked) {
        FireViewPropertyChanged(this, CreateCommandEventArgs("Mode", new Dictionary<string, object>() {
                { "Corners",  cornerRadio.Checked }
            }));
      }
    }

    private void change_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e) {
      FireViewPropertyChanged(this, CreateCommandEventArgs("Change", new Dictionary<string, object>() {
              { "Slot",  sender == changes[1] ? 1 : 0 }
          }));
    }

    private void copyLink_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e) {
      // Copy also needs a result. The link is disabled without one, and this check covers a click
      // that arrives anyway.
      if (m_reading == null || !m_reading.HasResult) {
        return;
      }
      try {
        Clipboard.SetText(m_reading.Clipboard);
      } catch (Exception) {
        // Another application may hold the clipboard open; nothing to do about it here.
        return;
      }
      m_copied = m_reading.Clipboard;
      copyLink.Text = "Copied";
      layoutContent();
    }

    private void startOverButton_Click(object sender, EventArgs e) {
      FireViewPropertyChanged(this, CreateCommandEventArgs("StartOver", new Dictionary<string, object>()));
    }

    private void closeButton_Click(object sender, EventArgs e) {
      Close();
    }

    #endregion

    #region Init methods etc.

    protected override void Dispose(bool disposing) {
      if (disposing) {
        components?.Dispose();
        // The big font is created by this form rather than taken from the theme, so the form
        // disposes of it itself.
        m_bigFont?.Dispose();
      }
      base.Dispose(disposing);
    }

    private static Label label(string name, Font font, Color fore) =>
        new Label {
          Name = name,
          AutoSize = false,
          AutoEllipsis = true,
          Font = font,
          ForeColor = fore,
          UseMnemonic = false,
        };

    private void InitializeComponent() {
      this.components = new System.ComponentModel.Container();
      this.SuspendLayout();

      // Sizes below are logical pixels, scaled by Windows.
      AutoScaleDimensions = new SizeF(96.0F, 96.0F);
      AutoScaleMode = AutoScaleMode.Dpi;
      Font = DaylightTheme.Body;
      BackColor = DaylightTheme.Surface;

      Text = "Smart Measure";
      Name = "SmartMeasureView";
      FormBorderStyle = FormBorderStyle.FixedDialog;
      MaximizeBox = false;
      MinimizeBox = false;
      ShowIcon = false;
      ShowInTaskbar = false;
      StartPosition = FormStartPosition.CenterParent;

      // In Data's font family, so the result matches the axes shown under it.
      m_bigFont = new Font(DaylightTheme.Data.FontFamily, 18.0F, FontStyle.Bold, GraphicsUnit.Point);

      titleLabel = label("titleLabel", DaylightTheme.Title, DaylightTheme.Ink);
      titleLabel.Text = "Smart Measure";
      subtitle = label("subtitle", DaylightTheme.Body, DaylightTheme.InkSecondary);
      subtitle.Text = "Click two things in the 3D view.";

      gapRadio = new RadioButton {
        Name = "gapRadio",
        Text = "&Gap between them",
        Font = DaylightTheme.Strong,
        Checked = true,
        UseMnemonic = true
      };
      gapRadio.CheckedChanged += mode_CheckedChanged;
      cornerRadio = new RadioButton {
        Name = "cornerRadio",
        Text = "C&orner to corner",
        Font = DaylightTheme.Strong,
        UseMnemonic = true
      };
      cornerRadio.CheckedChanged += mode_CheckedChanged;
      modeNote = label("modeNote", DaylightTheme.Body, DaylightTheme.InkMuted);
      // The description is measured in the layout and the panel is sized to fit its full
      // extent, so nothing here is shortened to "...".
      modeNote.AutoEllipsis = false;
      modeNote.Text = GapNote;

      var all = new List<Control> { titleLabel, subtitle, gapRadio, cornerRadio, modeNote };

      string[] slots = new[] { "from", "to" };
      for (int slot = 0; slot < 2; slot++) {
        rows[slot] = new Panel { Name = slots[slot] + "Row", BackColor = DaylightTheme.Surface };
        captions[slot] = label(slots[slot] + "Caption", DaylightTheme.Strong, DaylightTheme.InkSecondary);
        captions[slot].Text = slot == 0 ? "From" : "To";
        names[slot] = label(slots[slot] + "Name", DaylightTheme.Body, DaylightTheme.Ink);
        details[slot] = label(slots[slot] + "Detail", DaylightTheme.Body, DaylightTheme.InkSecondary);
        changes[slot] = new LinkLabel {
          Name = slots[slot] + "Change",
          Text = "Change",
          AutoSize = false,
          TextAlign = ContentAlignment.TopRight,
          UseMnemonic = false,
          Visible = false
        };
        changes[slot].LinkClicked += change_LinkClicked;
        rows[slot].Controls.AddRange(new Control[] { captions[slot], names[slot], changes[slot], details[slot] });
        all.Add(rows[slot]);
      }

      resultPanel = new Panel { Name = "resultPanel", BackColor = DaylightTheme.Well };
      distanceLabel = label("distanceLabel", m_bigFont, DaylightTheme.Ink);
      distanceLabel.TextAlign = ContentAlignment.MiddleLeft;
      axesLabel = label("axesLabel", DaylightTheme.Data, DaylightTheme.InkSecondary);
      statusLabel = label("statusLabel", DaylightTheme.Body, DaylightTheme.InkSecondary);
      resultPanel.Controls.AddRange(new Control[] { distanceLabel, axesLabel, statusLabel });
      all.Add(resultPanel);

      footer = new DialogFooter();

      copyLink = new LinkLabel {
        Name = "copyLink",
        Text = "Copy",
        AutoSize = true,
        UseMnemonic = false,
        Enabled = false
      };
      copyLink.LinkClicked += copyLink_LinkClicked;
      footer.SetLeft(copyLink);

      startOverButton = new Button {
        Name = "startOverButton",
        Text = "&Start over",
        UseVisualStyleBackColor = false
      };
      startOverButton.Click += startOverButton_Click;
      closeButton = new Button {
        Name = "closeButton",
        Text = "Close",
        UseVisualStyleBackColor = false
      };
      closeButton.Click += closeButton_Click;
      footer.Add(startOverButton);
      footer.Add(closeButton);
      footer.Arrange(new Button[] { startOverButton, closeButton }, this);

      AcceptButton = null;
      DaylightTheme.SetPrimary(startOverButton, false);

      for (int i = 0; i < all.Count; i++) {
        all[i].TabIndex = i;
      }
      footer.TabIndex = all.Count;

      Controls.AddRange(all.ToArray());
      Controls.Add(footer);

      // Every size inside this is decided at run time, so this is only the shape the
      // dialog grows from.
      ClientSize = new Size(388, 420);

      ResumeLayout(false);
    }

    #endregion

  }
}
