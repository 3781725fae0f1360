/*
 * Shows a modal dialog for wiring sensors to CRACs and for choosing reference sensors, and turns
 * each user action into a named command that it raises to the model through the view base. The
 * model opens it with "UpdateAndShowDialog", which loads the CRAC and sensor lists, fills the
 * three lists and blocks in ShowDialog; "Refresh" rereads only the copied-from CRACs and the
 * combine criterion before drawing again. All visible state is redrawn by render from the model's
 * objects and then placed by the two layout methods. The shared m_loading flag keeps events raised
 * while controls are being filled from going back out as commands.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using DpiUnits = Welvoro.Comm.Gui.DpiUnits;

namespace Welvoro.CoolSim.Forms.Views
{
  /// <summary>
  /// A view that keeps no connection state of its own beyond a staged sensor kind; every change is
  /// sent as a command, and what it shows comes from the model's CRAC and sensor objects.
  /// </summary>
  public class SensorConnectionEditorView : ViewBase
  {
    public SensorConnectionEditorView(ICommContext context)
        : base(context)
    {
      // The controls are built in code and must exist before any command can reach the handlers
      // below.
      InitializeComponent();
    }

    protected override bool OpensBeside { get { return true; } }

    public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
    {
      if (args.CommandName == "UpdateAndShowDialog")
      {
        // This call does not return until the dialog closes, because it ends in ShowDialog.
        updateAndShow(args.Data);
      }
      else if (args.CommandName == "Refresh")
      {
        // Only the copied-from CRACs and the criterion are read again; the CRAC and sensor lists
        // stay the ones from the last UpdateAndShowDialog, and render reads whatever their
        // properties hold now.
        readState(args.Data);
        render();
      }
    }

    // Both lists must be there before anything is shown.
    private void updateAndShow(Dictionary<string, object> data)
    {
      // A missing key or a value of another type gives null for either list, and the dialog then
      // stays hidden.
      object rawCracs, rawSensors;
      List<GeometryComm> cracs = data.TryGetValue("CRACList", out rawCracs)
          ? rawCracs as List<GeometryComm> : null;
      List<GeometryComm> sensors = data.TryGetValue("AllSensors", out rawSensors)
          ? rawSensors as List<GeometryComm> : null;
      if (cracs == null || sensors == null) return;

      // Raised before the lists are filled so that selecting the first CRAC does not send a
      // highlight command.
      m_loading = true;

      // OfType drops any entry that is not a Crac or Sensor, so the stored lists can be shorter
      // than what the model sent.
      m_cracs = cracs.OfType<Crac>().ToList();
      m_sensors = sensors.OfType<Sensor>().ToList();
      readState(data);

      cracList.Items.Clear();
      foreach (Crac crac in m_cracs) cracList.Items.Add(crac);
      fill(sensorList);
      fill(referenceList);

      // The connected CRAC the model hands over, or else the first one.
      object rawConnected;
      Crac connected = data.TryGetValue("ConnectedCrac", out rawConnected)
          ? rawConnected as Crac : null;
      Crac first = connected ?? m_cracs.FirstOrDefault();
      // An empty list gives a null first CRAC and a handed-over CRAC missing from the list gives
      // -1; in both cases nothing is selected and the page shows its "No CRAC picked" state.
      int index = m_cracs.IndexOf(first);
      if (index >= 0) cracList.SetSelected(index, true);

      // The flag must be cleared before render, which returns at once while it is set.
      m_loading = false;
      render();

      ActiveControl = cracList;
      // Reset on each showing so that OnFormClosing sends "Close" once per showing.
      m_closed = false;

      ShowDialog();
    }

    /// <summary>
    /// Every row starts unchecked and enabled as false; render sets the real state of each row.
    /// </summary>
    private void fill(SensorChecklist list)
    {
      list.Items.Clear();
      foreach (Sensor sensor in m_sensors)
        list.Items.Add(new SensorRow { Sensor = sensor });
    }

    private void readState(Dictionary<string, object> data)
    {
      object raw;
      // A key that is missing or holds another type leaves the field null, which the paste
      // controls read as nothing copied.
      m_copiedSensors = data.TryGetValue("CopiedSensorsFrom", out raw) ? raw as Crac : null;
      m_copiedVFD = data.TryGetValue("CopiedVFDFrom", out raw) ? raw as Crac : null;
      m_criteria = data.TryGetValue("RSTriggereCriteria", out raw) ? raw as string : null;
    }

    #region reading

    private List<Crac> selected
    {
      // Rebuilt from the list on each read, so it always follows the current selection.
      get { return cracList.SelectedItems.OfType<Crac>().ToList(); }
    }

    private Crac single
    {
      // Null both when nothing is picked and when several are, which is how the page tells the
      // single-CRAC view from the paste view.
      get { return selected.Count == 1 ? selected[0] : null; }
    }

    private static bool onVFD(Crac crac)
    {
      // Every VFD check in this form goes through this comparison.
      return crac.AirFlowSpecificationMethod.Value == 2;
    }

    /// <summary>
    /// Counts only sensors this form knows; a GUID in the CRAC's list that matches no loaded sensor
    /// is not counted.
    /// </summary>
    private int sensorCount(Crac crac)
    {
      StringListComm guids = crac.AttachedSensorsGUID;
      return m_sensors.Count(sensor => guids.Contains(sensor.GUID));
    }

    /// <summary>
    /// Linear over all CRACs for each sensor, and each row of both sensor lists calls it once per
    /// render.
    /// </summary>
    private List<Crac> readers(Sensor sensor)
    {
      return m_cracs.Where(c => c.AttachedSensorsGUID.Contains(sensor.GUID)).ToList();
    }

    // More than two CRACs are shown as the first one and a count.
    private static string names(List<Crac> cracs)
    {
      // Three CRACs A, B, C give "A and 2 more"; two give "A, B"; none give an empty string.
      return cracs.Count > 2
          ? cracs[0].Name + " and " + (cracs.Count - 1) + " more"
          : string.Join(", ", cracs.Select(c => c.Name));
    }

    private static string kindOf(SensorType type)
    {
      // Any kind other than pressure is shown as temperature.
      return type == SensorType.PressureType ? "pressure" : "temperature";
    }

    /// <summary>
    /// Gives the CRAC list's second line; warn is true only for a CRAC on VFD with no counted
    /// sensors, which DrawItem paints in the warning colour.
    /// </summary>
    private string summary(Crac crac, out bool warn)
    {
      int count = sensorCount(crac);
      bool vfd = onVFD(crac);
      warn = vfd && count == 0;

      // Three temperature sensors on VFD give "VFD · 3 temperature sensors"; one sensor with VFD
      // off gives "1 temperature sensor · VFD off".
      string what = count + " " + kindOf(crac.SensorsType) + " sensor" + (count == 1 ? "" : "s");
      if (vfd) return count == 0 ? "VFD · reads no sensors" : "VFD · " + what;
      return count == 0 ? "No sensors" : what + " · VFD off";
    }
    #endregion

    #region presentation

    // The guard stops the events the fills raise from being sent on as commands.
    private void render()
    {
      // A nested call, made while a fill is running, does nothing.
      if (m_loading) return;
      m_loading = true;
      SuspendLayout();

      // The CRAC rows draw their summaries themselves, so they are repainted to pick up changed
      // counts.
      cracList.Invalidate();

      Crac crac = single;
      List<Crac> picked = selected;

      bool any = crac != null;
      foreach (Control control in new Control[] { typeLabel, temperatureRadio, pressureRadio,
                                                  typeNote, sensorsLabel, sensorList, vfdButton,
                                                  summaryLabel, titleLabel })
      {
        // With one CRAC picked every single-CRAC control shows; otherwise only the title and
        // summary stay.
        control.Visible = any || control == titleLabel || control == summaryLabel;
      }
      foreach (Control control in new Control[] { pasteSensorsButton, pasteVfdButton,
                                                  disconnectButton, copiedNote })
      {
        // The paste controls appear only when two or more CRACs are picked.
        control.Visible = !any && picked.Count > 1;
      }

      if (any) renderCrac(crac);
      else if (picked.Count > 1) renderMany(picked);
      else
      {
        titleLabel.Text = "No CRAC picked";
        summaryLabel.Text = "Pick a CRAC on the left to see the sensors it reads.";
        summaryLabel.ForeColor = DaylightTheme.InkSecondary;
      }

      // The reference page is redrawn on every render, whichever tab is showing.
      renderReference();
      // Cleared before layout, which raises no commands.
      m_loading = false;
      ResumeLayout(false);

      // Lay the pages out again now that the visible controls are settled.
      layoutCracPage();
      // Layout runs after ResumeLayout because wrapped heights depend on texts that were just set.
      layoutReferencePage();
    }

    private void renderCrac(Crac crac)
    {
      int count = sensorCount(crac);
      bool vfd = onVFD(crac);
      // Here locked follows the raw GUID count, which can include GUIDs sensorCount does not
      // count.
      bool locked = crac.AttachedSensorsGUID.Count > 0;

      // m_pendingType is reset only when a different CRAC is shown, so a kind chosen on the radios
      // survives a Refresh of the same CRAC.
      if (!ReferenceEquals(m_typeFor, crac))
      {
        m_typeFor = crac;
        m_pendingType = crac.SensorsType == SensorType.PressureType
            ? SensorType.PressureType : SensorType.TemperatureType;
      }
      // A CRAC with sensors shows its real kind; one with none shows the staged choice that the
      // next connection will use.
      SensorType shows = locked ? crac.SensorsType : m_pendingType;

      titleLabel.Text = crac.Name;
      summaryLabel.ForeColor = vfd && count == 0 ? DaylightTheme.Warning : DaylightTheme.InkSecondary;

      summaryLabel.Text = !vfd ? (count == 0
            ? "Tick the sensors its fan should follow, then turn on its VFD."
            : "Its VFD is off, so its fan ignores these sensors until you turn it on.")
        : count == 0 ? "It's on VFD but reads no sensors. Tick the sensors its fan should follow."
        : "Its fan speed follows the sensors ticked below.";

      // The kind can only change while the CRAC has no sensors attached.
      temperatureRadio.Checked = shows != SensorType.PressureType;
      pressureRadio.Checked = shows == SensorType.PressureType;
      // Setting Checked above raises CheckedChanged, but m_loading is set during render, so
      // nothing is staged from it.
      temperatureRadio.Enabled = pressureRadio.Enabled = !locked;
      typeNote.Visible = locked;
      typeNote.Text = "Untick its sensors to change.";

      // The checked sensors are the ones the CRAC's GUID list names; a
      // reference sensor it does not read is greyed out.
      StringListComm links = crac.AttachedSensorsGUID;
      foreach (SensorRow row in sensorList.Items)
      {
        Sensor sensor = row.Sensor;
        row.Checked = links.Contains(sensor.GUID);
        // A checked row stays enabled so it can always be unticked; an unchecked reference sensor
        // cannot be ticked here.
        row.Enabled = row.Checked || !sensor.RSSensor;

        // CRACs other than this one that read the sensor become the row's "also …" note.
        var other = readers(sensor).Where(c => !ReferenceEquals(c, crac)).ToList();
        row.Note = !row.Checked && sensor.RSSensor ? "reference sensor"
            : other.Count > 0 ? "also " + names(other) : null;
      }
      sensorList.Invalidate();

      vfdButton.Text = vfd ? "VFD settings…" : "Turn on VFD…";
      // Turning VFD on is offered only once the CRAC has attached sensors.
      vfdButton.Enabled = vfd || crac.AttachedSensorsGUID.Count > 0;
    }

    private void renderMany(List<Crac> picked)
    {
      titleLabel.Text = picked.Count + " CRACs picked";
      summaryLabel.ForeColor = DaylightTheme.InkSecondary;
      summaryLabel.Text = "Paste copied sensors or VFD settings into all of them at once.";

      // Paste is offered only when something was copied and some picked CRAC
      // is not the one it was copied from.
      bool sensorsTo = !ReferenceEquals(m_copiedSensors, null)
          && picked.Any(c => !ReferenceEquals(c, m_copiedSensors));
      bool vfdTo = !ReferenceEquals(m_copiedVFD, null)
          && picked.Any(c => !ReferenceEquals(c, m_copiedVFD));

      // The button names the source CRAC once something has been copied.
      pasteSensorsButton.Text = ReferenceEquals(m_copiedSensors, null)
          ? "Paste sensors" : "Paste sensors from " + m_copiedSensors.Name;
      pasteSensorsButton.Enabled = sensorsTo;

      pasteVfdButton.Text = ReferenceEquals(m_copiedVFD, null)
          ? "Paste VFD settings" : "Paste VFD settings from " + m_copiedVFD.Name;
      pasteVfdButton.Enabled = vfdTo;

      // Offered when at least one picked CRAC has a GUID in its list.
      disconnectButton.Enabled = picked.Any(c => c.AttachedSensorsGUID.Count > 0);

      // Shown while either kind of copy is missing, with text naming what still has to be copied.
      copiedNote.Visible = ReferenceEquals(m_copiedSensors, null) || ReferenceEquals(m_copiedVFD, null);
      copiedNote.Text = ReferenceEquals(m_copiedSensors, null) && ReferenceEquals(m_copiedVFD, null)
          ? "To paste, right-click a CRAC and copy its sensors or VFD settings first."
          : ReferenceEquals(m_copiedSensors, null)
              ? "To paste sensors, right-click a CRAC and copy its sensors first."
              : "To paste VFD settings, right-click a CRAC on VFD and copy them first.";
    }

    private void renderReference()
    {
      // Reference sensors matter only when some CRAC is on VFD, follows pressure and has sensors
      // attached.
      bool used = m_cracs.Any(c => onVFD(c) && c.SensorsType == SensorType.PressureType
                                   && c.AttachedSensorsGUID.Count > 0);
      // The flag is kept for layoutReferencePage, since a control's Visible reads false while its
      // tab page is hidden.
      referenceNote.Visible = m_referenceNoteShown = !used;
      referenceNote.Text = "No CRAC here follows pressure on a VFD, so reference sensors change nothing until one does.";

      // An empty criterion is treated as "Avg"; a value matching no choice, compared without case,
      // falls back to the first choice, which is Average.
      string criteria = string.IsNullOrEmpty(m_criteria) ? "Avg" : m_criteria;
      Choice current = combineCombo.Items.OfType<Choice>()
          .FirstOrDefault(c => string.Equals(c.Value, criteria, StringComparison.OrdinalIgnoreCase))
          ?? combineCombo.Items.OfType<Choice>().First();
      // This raises SelectedIndexChanged, but m_loading keeps it from being sent back as a
      // command.
      combineCombo.SelectedItem = current;

      foreach (SensorRow row in referenceList.Items)
      {
        Sensor sensor = row.Sensor;
        var cracs = readers(sensor);
        row.Checked = sensor.RSSensor;
        // A sensor that is not yet a reference sensor can be ticked only when the model marks it
        // available.
        row.Enabled = sensor.RSSensor || sensor.RSSensor_available;
        // A sensor read by CRACs names them; an unavailable unused one says it frees up on
        // reopening.
        row.Note = cracs.Count > 0 ? "read by " + names(cracs)
            : row.Enabled ? null : "free once the model is reopened";
      }
      referenceList.Invalidate();
    }
    #endregion

    #region page arrangement

    // These place the pages' children from the page width.
    private int px(int logical)
    {
      // Logical pixels are scaled for this form's DPI through DpiUnits, so all sizes in this
      // region are given at 96 DPI.
      return DpiUnits.Px(this, logical);
    }

    /// <summary>
    /// Height of the label's text wrapped at the width; empty text takes no height, so a blank note
    /// adds no space.
    /// </summary>
    private static int wrapped(Label label, int width)
    {
      if (string.IsNullOrEmpty(label.Text)) return 0;
      // NoPrefix matches note labels, which show ampersands as written.
      return TextRenderer.MeasureText(label.Text, label.Font, new Size(width, int.MaxValue),
          TextFormatFlags.NoPrefix | TextFormatFlags.WordBreak).Height;
    }

    private const int Edge = 16;
    private const int ListWidth = 248;
    private const int Gap = 20;
    private const int SectionGap = 16;

    private void layoutCracPage()
    {
      // Resize can fire before the page has a real size; laying out at zero width would give
      // negative sizes.
      if (cracPage.Width <= 0) return;   // the first pass, before WinForms has a size to hand it

      int edge = px(Edge);
      Size in_ = cracPage.ClientSize;

      int list = px(ListWidth);
      int hintHeight = wrapped(cracHint, list);
      // The CRAC list fills the column above its hint, but never shorter than 80; at a page height
      // of 460, an edge of 16 and a 30-high hint it gets 460 - 32 - 30 - 6 = 392.
      cracList.SetBounds(edge, edge, list,
          Math.Max(px(80), in_.Height - 2 * edge - hintHeight - px(6)));
      cracHint.SetBounds(edge, cracList.Bottom + px(6), list, hintHeight);

      int column = cracList.Right + px(Gap);
      // The right column takes what is left of the page, at least 160 wide.
      int width = Math.Max(px(160), in_.Width - column - edge);
      int y = edge - px(2);

      titleLabel.SetBounds(column, y, width, titleLabel.PreferredHeight);
      y = titleLabel.Bottom + px(2);
      summaryLabel.SetBounds(column, y, width, wrapped(summaryLabel, width));
      y = summaryLabel.Bottom + px(16);

      // The same test render uses, so the layout matches the controls render made visible.
      if (single != null)
      {
        typeLabel.SetBounds(column, y, width, typeLabel.PreferredHeight);
        y = typeLabel.Bottom + px(4);
        var temperatureSize = temperatureRadio.PreferredSize;
        var pressureSize = pressureRadio.PreferredSize;
        temperatureRadio.SetBounds(column, y, temperatureSize.Width, temperatureSize.Height);
        pressureRadio.SetBounds(temperatureRadio.Right + px(16), y, pressureSize.Width, pressureSize.Height);
        // The note sits beside the radios, filling to the right edge.
        int noteLeft = pressureRadio.Right + px(16);
        // Vertically centred on the radio's height; its width is clamped at zero when the radios
        // already reach the right edge.
        typeNote.SetBounds(noteLeft,
            y + (pressureSize.Height - typeNote.PreferredHeight) / 2,
            Math.Max(0, column + width - noteLeft), typeNote.PreferredHeight);
        y = Math.Max(temperatureRadio.Bottom, pressureRadio.Bottom) + px(16);
        sensorsLabel.SetBounds(column, y, width, sensorsLabel.PreferredHeight);
        y = sensorsLabel.Bottom + px(4);

        // The VFD button sits at the bottom edge and the sensor list fills down to 12 above it, at
        // least 60 high.
        int buttons = in_.Height - edge - vfdButton.Height;
        // ListBox rejects an item height above 255, hence the cap.
        sensorList.ItemHeight = Math.Min(255, sensorList.Font.Height + px(10));
        sensorList.SetBounds(column, y, width, Math.Max(px(60), buttons - px(12) - y));
        vfdButton.SetBounds(column, buttons, buttonWidth(vfdButton, width), vfdButton.Height);
      }
      else
      {
        // In the paste view the three buttons stack from the top, 8 apart, with the note below.
        foreach (Button button in new[] { pasteSensorsButton, pasteVfdButton, disconnectButton })
        {
          button.SetBounds(column, y, buttonWidth(button, width), button.Height);
          y = button.Bottom + px(8);
        }
        copiedNote.SetBounds(column, y + px(4), width, wrapped(copiedNote, width));
      }
    }

    private void layoutReferencePage()
    {
      if (referencePage.Width <= 0) return;   // the first pass, before WinForms has a size to hand it

      int edge = px(Edge);
      Size in_ = referencePage.ClientSize;
      int width = in_.Width - 2 * edge;
      int y = edge;

      referenceIntro.SetBounds(edge, y, width, wrapped(referenceIntro, width));
      y = referenceIntro.Bottom + px(8);
      // The note takes room only when renderReference showed it; the extra 8 below is added either
      // way.
      if (m_referenceNoteShown)
      {
        referenceNote.SetBounds(edge, y, width, wrapped(referenceNote, width));
        y = referenceNote.Bottom + px(8);
      }
      y += px(8);

      combineLabel.SetBounds(edge, y, width, combineLabel.PreferredHeight);
      y = combineLabel.Bottom + px(4);
      // The combo keeps a fixed width of 220 instead of stretching.
      combineCombo.SetBounds(edge, y, px(220), combineCombo.Height);
      y = combineCombo.Bottom + px(16);

      referenceLabel.SetBounds(edge, y, width, referenceLabel.PreferredHeight);
      y = referenceLabel.Bottom + px(4);
      referenceList.ItemHeight = Math.Min(255, referenceList.Font.Height + px(10));
      // The reference list fills the rest of the page, at least 60 high.
      referenceList.SetBounds(edge, y, width, Math.Max(px(60), in_.Height - edge - y));
    }

    private Dictionary<string, object> pickedData()
    {
      // Every CRAC command carries the current selection under this key, one entry per picked
      // CRAC.
      return new Dictionary<string, object>
      {
        { "SelectedCracList", selected.Cast<IGeometryComm>().ToList() }
      };
    }

    private void fire(string command, Dictionary<string, object> data)
    {
      // Wraps the command and its data in event args and raises them to the model through the view
      // base.
      FireViewPropertyChanged(this, CreateCommandEventArgs(command, data));
    }
    #endregion

    #region handlers

    // Selecting CRACs highlights them in the modeller.
    private void cracList_SelectedIndexChanged(object sender, EventArgs e)
    {
      // Ignored while loading, so filling the list and selecting the first CRAC send no highlight.
      if (m_loading) return;
      fire("HighLightCracs", pickedData());
    }

    private void cracList_MeasureItem(object sender, MeasureItemEventArgs e)
    {
      // Room for two text lines plus 14 of padding, capped at ListBox's 255 limit.
      e.ItemHeight = Math.Min(255, 2 * cracList.Font.Height + px(14));
    }

    // Each row shows the CRAC's name and a one-line summary; a picked row is
    // tinted and carries an accent stripe on its left.
    private void cracList_DrawItem(object sender, DrawItemEventArgs e)
    {
      // DrawItem can be asked for index -1 on an empty list.
      if (e.Index < 0 || e.Index >= cracList.Items.Count) return;
      Crac crac = cracList.Items[e.Index] as Crac;
      if (crac == null) return;

      Rectangle bounds = e.Bounds;
      bool picked = (e.State & DrawItemState.Selected) != 0;

      using (var back = new SolidBrush(picked ? DaylightTheme.AccentDim : DaylightTheme.Surface))
        e.Graphics.FillRectangle(back, bounds);
      if (picked)
      {
        using (var stripe = new SolidBrush(DaylightTheme.Accent))
          e.Graphics.FillRectangle(stripe, bounds.X, bounds.Y, px(3), bounds.Height);
      }

      int margin = px(12);
      int lineHeight = cracList.Font.Height;
      // The name and summary lines, 2 apart, are centred together in the row.
      int top = bounds.Y + (bounds.Height - 2 * lineHeight - px(2)) / 2;
      var flags = TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix | TextFormatFlags.NoPadding;

      TextRenderer.DrawText(e.Graphics, crac.Name, DaylightTheme.Strong, new Rectangle(
          bounds.X + margin, top, bounds.Width - 2 * margin, lineHeight), DaylightTheme.Ink, flags);

      bool warn;
      TextRenderer.DrawText(e.Graphics, summary(crac, out warn), cracList.Font, new Rectangle(
          bounds.X + margin, top + lineHeight + px(2), bounds.Width - 2 * margin, lineHeight),
          warn ? DaylightTheme.Warning : DaylightTheme.InkSecondary, flags);

      // The focus rectangle is drawn only while the list has focus and Windows has not asked to
      // hide it.
      if ((e.State & DrawItemState.Focus) != 0 && cracList.Focused
          && (e.State & DrawItemState.NoFocusRect) == 0)
      {
        ControlPaint.DrawFocusRectangle(e.Graphics, bounds);
      }
    }

    // Selection moves to the row under the cursor before the menu is chosen,
    // so its items always refer to the row that was right-clicked.
    private void cracList_MouseDown(object sender, MouseEventArgs e)
    {
      if (e.Button != MouseButtons.Right) return;
      int index = cracList.IndexFromPoint(e.Location);
      if (index < 0 || !cracList.GetItemRectangle(index).Contains(e.Location)) return;
      // A right-click on a row already picked leaves the multi-selection alone, so the menu acts
      // on all picked CRACs.
      if (!cracList.GetSelected(index))
      {
        // BeginUpdate keeps the clear and reselect from repainting twice.
        cracList.BeginUpdate();
        cracList.ClearSelected();
        cracList.SetSelected(index, true);
        cracList.EndUpdate();
      }
    }

    private void cracMenu_Opening(object sender, System.ComponentModel.CancelEventArgs e)
    {
      List<Crac> picked = selected;
      // With nothing picked the menu does not open at all.
      if (picked.Count == 0) { e.Cancel = true; return; }

      Crac crac = single;
      vfdItem.Visible = crac != null;
      if (crac != null)
      {
        vfdItem.Text = onVFD(crac) ? "VFD settings…" : "Turn on VFD…";
        // Same rules as the VFD button and paste buttons in render, kept in step by hand.
        vfdItem.Enabled = onVFD(crac) || crac.AttachedSensorsGUID.Count > 0;
      }
      // Copying needs exactly one CRAC, so pickedData then carries just that CRAC.
      copySensorsItem.Enabled = crac != null && crac.AttachedSensorsGUID.Count > 0;
      copyVfdItem.Enabled = crac != null && onVFD(crac);
      pasteSensorsItem.Text = ReferenceEquals(m_copiedSensors, null)
          ? "Paste sensors" : "Paste sensors from " + m_copiedSensors.Name;
      pasteSensorsItem.Enabled = !ReferenceEquals(m_copiedSensors, null)
          && picked.Any(c => !ReferenceEquals(c, m_copiedSensors));
      pasteVfdItem.Text = ReferenceEquals(m_copiedVFD, null)
          ? "Paste VFD settings" : "Paste VFD settings from " + m_copiedVFD.Name;
      pasteVfdItem.Enabled = !ReferenceEquals(m_copiedVFD, null)
          && picked.Any(c => !ReferenceEquals(c, m_copiedVFD));
      disconnectItem.Enabled = picked.Any(c => c.AttachedSensorsGUID.Count > 0);
    }

    // Only the radio that goes checked speaks, so the unchecked event for the
    // other radio stages nothing.
    private void typeRadio_CheckedChanged(object sender, EventArgs e)
    {
      RadioButton radio = sender as RadioButton;
      if (m_loading || radio == null || !radio.Checked) return;
      // Only stages the kind; nothing is sent until a sensor is ticked while the CRAC has no
      // sensors.
      m_pendingType = ReferenceEquals(radio, pressureRadio)
          ? SensorType.PressureType : SensorType.TemperatureType;
    }

    // Ticking a row connects the sensor to the picked CRAC; unticking it
    // disconnects it.
    private void sensorList_Toggled(SensorRow row)
    {
      // Toggles are ignored unless exactly one CRAC is picked.
      Crac crac = single;
      if (crac == null) return;

      var data = new Dictionary<string, object>
      {
        { "SelectedItemsList", new List<GeometryComm> { row.Sensor } },
        { "SelectedCrac", crac }
      };

      // row.Checked is the state drawn before the click; it is not flipped here, so a checked row
      // asks to disconnect and an unchecked one to connect, and the row changes only when render
      // runs again.
      if (row.Checked)
      {
        fire("DisconnectObjects", data);
      }
      else
      {
        // Only a connection carries the kind, taken from the staged radio choice.
        data.Add("SensorOfType",
            m_pendingType == SensorType.PressureType ? "Pressure" : "Temperature");
        fire("ConnectObjects", data);
      }
    }

    private void referenceList_Toggled(SensorRow row)
    {
      // As with the CRAC sensors, the row's drawn state decides the command and is not changed
      // here.
      fire(row.Checked ? "RSDisconnectObjects" : "RSConnectObjects",
          new Dictionary<string, object>
          {
            { "SelectedItemsList", new List<GeometryComm> { row.Sensor } }
          });
    }

    private void combineCombo_SelectedIndexChanged(object sender, EventArgs e)
    {
      Choice choice = combineCombo.SelectedItem as Choice;
      // Skipped while render sets the combo, so only a user's choice is sent.
      if (m_loading || choice == null) return;
      fire("RSUpdateTriggerCriteria",
          new Dictionary<string, object> { { "RSTriggerCriteria", choice.Value } });
    }

    private void tabs_SelectedIndexChanged(object sender, EventArgs e)
    {
      // Sends whether the reference tab is the one now showing.
      fire("ShowReference",
          new Dictionary<string, object> { { "On", ReferenceEquals(tabs.SelectedTab, referencePage) } });
    }

    private void vfd_Click(object sender, EventArgs e)
    {
      // The VFD button and menu item act only on a single picked CRAC.
      if (single != null) fire("OpenVFDData", pickedData());
    }

    private void copySensors_Click(object sender, EventArgs e)
    {
      fire("CopySensorConnections", pickedData());
    }

    private void copyVfd_Click(object sender, EventArgs e)
    {
      fire("CopyVFDData", pickedData());
    }

    private void pasteSensors_Click(object sender, EventArgs e)
    {
      fire("PasteSensorConnections", pickedData());
    }

    private void pasteVfd_Click(object sender, EventArgs e)
    {
      fire("PasteVFDData", pickedData());
    }

    private void disconnect_Click(object sender, EventArgs e)
    {
      // Sends the whole selection; the menu and button enable this only when some picked CRAC has
      // sensors.
      fire("RemoveConnections", pickedData());
    }

    #endregion

    // The model is told once that the window has closed.
    protected override void OnFormClosing(FormClosingEventArgs e)
    {
      base.OnFormClosing(e);
      // A close cancelled by a handler is not reported, and m_closed stops a second report in the
      // same showing.
      if (e.Cancel || m_closed) return;
      m_closed = true;
      fire("Close", new Dictionary<string, object>());
    }

    protected override void OnLoad(EventArgs e)
    {
      // The minimum client size is 600 by 380 logical pixels plus the footer, converted to a
      // window size.
      MinimumSize = SizeFromClientSize(new Size(px(600), px(380) + footer.Height));
      base.OnLoad(e);
    }

    protected override void Dispose(bool disposing)
    {
      if (disposing && (components != null)) { components.Dispose(); }
      base.Dispose(disposing);
    }

    /// <summary>
    /// Draws a rounded check box whose colours follow the on and enabled flags; the smoothing mode
    /// is put back afterwards so later text and lines draw as before.
    /// </summary>
    private static void DrawTickBox(System.Drawing.Graphics g, Rectangle box, bool on, bool enabled, Control scale)
    {
      var smoothing = g.SmoothingMode;
      g.SmoothingMode = SmoothingMode.AntiAlias;

      Color fill = on
          ? (enabled ? DaylightTheme.Accent : DaylightTheme.InkMuted)
          : (enabled ? DaylightTheme.Surface : DaylightTheme.Well);
      // A ticked box has its border in its fill colour, so it reads as one solid shape.
      Color edge = on ? fill : (enabled ? DaylightTheme.InkMuted : DaylightTheme.Border);

      using (GraphicsPath path = DaylightTheme.RoundedRectangle(box, DpiUnits.Px(scale, 3)))
      {
        using (var brush = new SolidBrush(fill)) g.FillPath(brush, path);
        using (var pen = new Pen(edge, 1)) g.DrawPath(pen, path);
      }

      if (on)
      {
        using (var mark = new Pen(Color.White, Math.Max(1.5f, DpiUnits.Px(scale, 2)))
        {
          StartCap = LineCap.Round, EndCap = LineCap.Round, LineJoin = LineJoin.Round
        })
        {
          // The tick's three points are fractions of the box, so it scales with the box size.
          g.DrawLines(mark, new[]
          {
            new PointF(box.X + box.Width * 0.24f, box.Y + box.Height * 0.52f),
            new PointF(box.X + box.Width * 0.43f, box.Y + box.Height * 0.71f),
            new PointF(box.X + box.Width * 0.77f, box.Y + box.Height * 0.31f)
          });
        }
      }

      g.SmoothingMode = smoothing;
    }

    private static Label fieldLabel(string name, string text)
    {
      // UseMnemonic lets the ampersand in a field label give it an access key.
      return new Label
      {
        Name = name, Text = text, AutoSize = false,
        Font = DaylightTheme.Strong, UseMnemonic = true
      };
    }

    private static Label noteLabel(string name, Color color)
    {
      // Notes show ampersands as written and take their text from render or the designer.
      return new Label
      {
        Name = name, AutoSize = false, ForeColor = color, UseMnemonic = false
      };
    }

    private int buttonWidth(Button button, int room)
    {
      // Text width plus 28, at least 76, never wider than the room; text 100 wide gives 128, and
      // with 120 of room 120.
      return Math.Min(room,
          Math.Max(px(76), TextRenderer.MeasureText(button.Text, button.Font).Width + px(28)));
    }

    private static Button pageButton(string name, EventHandler click)
    {
      var button = new Button { Name = name, UseVisualStyleBackColor = false };
      DialogFooter.StyleButton(button);
      // Set after StyleButton so the layout methods control the width.
      button.AutoSize = false;
      button.Click += click;
      return button;
    }

    private ToolStripMenuItem menuItem(string name, string text, EventHandler click)
    {
      // The same handlers serve the menu items and page buttons, so both paths send the same
      // commands.
      var item = new ToolStripMenuItem(text) { Name = name };
      item.Click += click;
      return item;
    }

    #region designer

    /// <summary>
    /// Owns the context menu, which is disposed with the form.
    /// </summary>
    private System.ComponentModel.IContainer components = null;

    // A sensor row: a checkbox, the name, and a note on what else reads the
    // sensor. Also the reference page's row, checked when the sensor is a
    // reference sensor.
    private sealed class SensorRow
    {
      public Sensor Sensor;
      public bool Checked;
      public bool Enabled;
      public string Note;

      /// <summary>
      /// The list's text for the row, used for accessibility and keyboard search.
      /// </summary>
      public override string ToString() { return Sensor.Name; }
    }

    // One entry of the combine-readings combo.
    private sealed class Choice
    {
      /// <summary>
      /// The string sent to the model as the criterion, matched against what the model reports.
      /// </summary>
      public string Value;
      public string Text;
      public override string ToString() { return Text; }
    }

    // A list that draws its own check boxes and answers a click on a row.
    // Keyboard Space toggles too, and a disabled row ignores both.
    private sealed class SensorChecklist : ListBox
    {
      public event Action<SensorRow> Toggled;

      public SensorChecklist()
      {
        DrawMode = DrawMode.OwnerDrawFixed;
        IntegralHeight = false;
        BorderStyle = BorderStyle.FixedSingle;
        SelectionMode = SelectionMode.One;
      }

      public SensorRow Row(int index)
      {
        // Null for index -1, which SelectedIndex gives when no row is selected.
        return (index < 0 || index >= Items.Count) ? null : Items[index] as SensorRow;
      }

      protected override void OnDrawItem(DrawItemEventArgs e)
      {
        SensorRow row = Row(e.Index);
        if (row == null) return;

        Rectangle bounds = e.Bounds;
        // The selection tint shows only while focused, which is why focus changes repaint the
        // list.
        using (var back = new SolidBrush(
            ((e.State & DrawItemState.Selected) != 0 && Focused)
                ? DaylightTheme.AccentDim : DaylightTheme.Surface))
          e.Graphics.FillRectangle(back, bounds);

        int margin = DpiUnits.Px(this, 8);
        int box = DpiUnits.Px(this, 14);
        var mark = new Rectangle(bounds.X + margin, bounds.Y + (bounds.Height - box) / 2, box, box);
        DrawTickBox(e.Graphics, mark, row.Checked, row.Enabled, this);

        int left = mark.Right + margin;
        int right = bounds.Right - margin;

        if (!string.IsNullOrEmpty(row.Note))
        {
          // The note gets at most half the text width, right-aligned, and the name fills what is
          // left.
          int width = Math.Min(TextRenderer.MeasureText(e.Graphics, row.Note, Font,
                  Size.Empty, TextFormatFlags.NoPadding).Width, (right - left) / 2);
          TextRenderer.DrawText(e.Graphics, row.Note, Font,
              new Rectangle(right - width, bounds.Y, width, bounds.Height), DaylightTheme.InkMuted,
              TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix | TextFormatFlags.Right
              | TextFormatFlags.VerticalCenter | TextFormatFlags.NoPadding);
          right -= width + margin;
        }

        TextRenderer.DrawText(e.Graphics, row.Sensor.Name, Font,
            new Rectangle(left, bounds.Y, Math.Max(0, right - left), bounds.Height),
            row.Enabled ? DaylightTheme.Ink : DaylightTheme.InkMuted,
            TextFormatFlags.EndEllipsis | TextFormatFlags.NoPrefix | TextFormatFlags.VerticalCenter
            | TextFormatFlags.NoPadding);
      }

      protected override void OnMouseUp(MouseEventArgs e)
      {
        base.OnMouseUp(e);
        if (e.Button != MouseButtons.Left) return;
        int index = IndexFromPoint(e.Location);
        // The rectangle check ignores clicks in the empty space below the last row, which
        // IndexFromPoint can still map to a row.
        if (index >= 0 && GetItemRectangle(index).Contains(e.Location)) toggle(index);
      }

      protected override void OnKeyDown(KeyEventArgs e)
      {
        if (e.KeyCode == Keys.Space && e.Modifiers == Keys.None)
        {
          toggle(SelectedIndex);
          // SuppressKeyPress stops the space reaching the list's own type-to-search.
          e.Handled = e.SuppressKeyPress = true;
          return;
        }
        base.OnKeyDown(e);
      }

      protected override void OnGotFocus(EventArgs e) { base.OnGotFocus(e); Invalidate(); }
      protected override void OnLostFocus(EventArgs e) { base.OnLostFocus(e); Invalidate(); }

      private void toggle(int index)
      {
        SensorRow row = Row(index);
        // A disabled row, or no subscriber, ignores the toggle.
        if (row != null && row.Enabled && Toggled != null) Toggled(row);
      }
    }

    private Panel body;
    private FlatTabControl tabs;
    private TabPage cracPage;
    private TabPage referencePage;
    private ListBox cracList;
    private Label cracHint;
    private Label titleLabel;
    private Label summaryLabel;
    private Label typeLabel;
    private RadioButton temperatureRadio;
    private RadioButton pressureRadio;
    private Label typeNote;
    private Label sensorsLabel;
    private SensorChecklist sensorList;
    private Button vfdButton;
    private Button pasteSensorsButton;
    private Button pasteVfdButton;
    private Button disconnectButton;
    private Label copiedNote;
    private Label referenceIntro;
    private Label referenceNote;
    private Label combineLabel;
    private ComboBox combineCombo;
    private Label referenceLabel;
    private SensorChecklist referenceList;
    private ContextMenuStrip cracMenu;
    private ToolStripMenuItem vfdItem;
    private ToolStripMenuItem copySensorsItem;
    private ToolStripMenuItem copyVfdItem;
    private ToolStripMenuItem pasteSensorsItem;
    private ToolStripMenuItem pasteVfdItem;
    private ToolStripMenuItem disconnectItem;
    private DialogFooter footer;
    private Button closeButton;

    // what the model last sent
    private List<Crac> m_cracs = new List<Crac>();
    /// <summary>
    /// Replaced on each UpdateAndShowDialog; every render and the per-row readers work over these
    /// lists.
    /// </summary>
    private List<Sensor> m_sensors = new List<Sensor>();
    private Crac m_copiedSensors;
    private Crac m_copiedVFD;
    private string m_criteria;

    // the form's own state: the CRAC being edited and the temperature
    // / pressure choice that stages a connection on it
    private Crac m_typeFor;
    /// <summary>
    /// Staged kind for m_typeFor; meaningful only while that CRAC is the single one picked.
    /// </summary>
    private SensorType m_pendingType;
    /// <summary>
    /// Set during the first fill and each render so that events from setting controls are not sent
    /// as commands.
    /// </summary>
    private bool m_loading;
    private bool m_closed;
    /// <summary>
    /// Set by renderReference and read by layoutReferencePage.
    /// </summary>
    private bool m_referenceNoteShown;

    /// <summary>
    /// Builds every control, wires its handlers and places each on its tab page; layout is left to
    /// the page Resize handlers, tab order follows each array's order, and the Close button's
    /// Cancel result ends ShowDialog so that OnFormClosing sends "Close".
    /// </summary>
    private void InitializeComponent()
    {
      this.components = new System.ComponentModel.Container();
      this.SuspendLayout();

      this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
      this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
      this.Font = DaylightTheme.Body;
      this.BackColor = DaylightTheme.Surface;
      this.Text = "Sensor Connections";
      this.Name = "SensorConnectionEditorView";
      this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
      this.MaximizeBox = false;
      this.MinimizeBox = false;
      this.ShowIcon = false;
      this.ShowInTaskbar = false;
      this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;

      // Column one: the CRACs and the hint below them.
      this.cracList = new ListBox
      {
        Name = "cracList",
        DrawMode = DrawMode.OwnerDrawVariable,
        SelectionMode = SelectionMode.MultiExtended,
        IntegralHeight = false,
        BorderStyle = BorderStyle.FixedSingle,
        AccessibleName = "CRACs"
      };
      this.cracList.MeasureItem += cracList_MeasureItem;
      this.cracList.DrawItem += cracList_DrawItem;
      this.cracList.SelectedIndexChanged += cracList_SelectedIndexChanged;
      this.cracList.MouseDown += cracList_MouseDown;

      this.cracHint = noteLabel("cracHint", DaylightTheme.InkMuted);
      this.cracHint.Text = "Ctrl-click to pick several. Right-click to copy and paste.";

      // Column two: the picked CRAC's state and what can be done to it.
      this.titleLabel = new Label
      {
        Name = "titleLabel", AutoSize = false, AutoEllipsis = true,
        Font = DaylightTheme.Title, UseMnemonic = false
      };
      this.summaryLabel = noteLabel("summaryLabel", DaylightTheme.InkSecondary);
      this.typeLabel = fieldLabel("typeLabel", "Fan speed &follows");
      this.temperatureRadio = new RadioButton { Name = "temperatureRadio", Text = "Temperature", AutoSize = true };
      this.temperatureRadio.CheckedChanged += typeRadio_CheckedChanged;
      this.pressureRadio = new RadioButton { Name = "pressureRadio", Text = "Pressure", AutoSize = true };
      this.pressureRadio.CheckedChanged += typeRadio_CheckedChanged;
      this.typeNote = noteLabel("typeNote", DaylightTheme.InkMuted);
      this.typeNote.AutoEllipsis = true;

      this.sensorsLabel = fieldLabel("sensorsLabel", "&Sensors it reads");
      this.sensorList = new SensorChecklist { Name = "sensorList", AccessibleName = "Sensors it reads" };
      this.sensorList.Toggled += sensorList_Toggled;

      this.vfdButton = pageButton("vfdButton", vfd_Click);
      this.pasteSensorsButton = pageButton("pasteSensorsButton", pasteSensors_Click);
      this.pasteVfdButton = pageButton("pasteVfdButton", pasteVfd_Click);
      this.disconnectButton = pageButton("disconnectButton", disconnect_Click);
      this.disconnectButton.Text = "Disconnect all sensors";
      this.copiedNote = noteLabel("copiedNote", DaylightTheme.InkMuted);

      // The CRAC list's right-click menu.
      this.cracMenu = new ContextMenuStrip(this.components) { Name = "cracMenu" };
      this.vfdItem = menuItem("vfdItem", "VFD settings…", vfd_Click);
      this.copySensorsItem = menuItem("copySensorsItem", "Copy sensors", copySensors_Click);
      this.copyVfdItem = menuItem("copyVfdItem", "Copy VFD settings", copyVfd_Click);
      this.pasteSensorsItem = menuItem("pasteSensorsItem", "Paste sensors", pasteSensors_Click);
      this.pasteVfdItem = menuItem("pasteVfdItem", "Paste VFD settings", pasteVfd_Click);
      this.disconnectItem = menuItem("disconnectItem", "Disconnect all sensors", disconnect_Click);
      this.cracMenu.Items.AddRange(new ToolStripItem[]
      {
        this.vfdItem, new ToolStripSeparator(),
        this.copySensorsItem, this.copyVfdItem, this.pasteSensorsItem, this.pasteVfdItem,
        new ToolStripSeparator(), this.disconnectItem
      });
      this.cracMenu.Opening += cracMenu_Opening;
      DaylightMenuRenderer.Apply(this.cracMenu);
      this.cracList.ContextMenuStrip = this.cracMenu;

      // Reference sensors
      this.referenceIntro = noteLabel("referenceIntro", DaylightTheme.Ink);
      this.referenceIntro.Text = "Pressure-controlled CRACs read their sensors relative to these. With none, they use the room's average pressure. Temperature-controlled CRACs ignore them.";
      this.referenceNote = noteLabel("referenceNote", DaylightTheme.Warning);
      this.combineLabel = fieldLabel("combineLabel", "&Combine readings by");
      this.combineCombo = new ComboBox
      {
        Name = "combineCombo", DropDownStyle = ComboBoxStyle.DropDownList
      };
      this.combineCombo.Items.AddRange(new object[]
      {
        new Choice { Value = "Avg", Text = "Average" },
        new Choice { Value = "Min", Text = "Lowest" },
        new Choice { Value = "Max", Text = "Highest" },
        new Choice { Value = "Rms", Text = "Root mean square" }
      });
      this.combineCombo.SelectedIndexChanged += combineCombo_SelectedIndexChanged;
      this.referenceLabel = fieldLabel("referenceLabel", "&Reference sensors");
      this.referenceList = new SensorChecklist { Name = "referenceList", AccessibleName = "Reference sensors" };
      this.referenceList.Toggled += referenceList_Toggled;

      // The tab pages.
      this.cracPage = new TabPage("CRACs")
      {
        Name = "cracPage",
        BackColor = DaylightTheme.Surface,
        UseVisualStyleBackColor = false
      };
      Control[] cracOnPage =
      {
        this.cracList, this.cracHint, this.titleLabel, this.summaryLabel, this.typeLabel,
        this.temperatureRadio, this.pressureRadio, this.typeNote, this.sensorsLabel, this.sensorList,
        this.vfdButton, this.pasteSensorsButton, this.pasteVfdButton, this.disconnectButton,
        this.copiedNote,
        new Label { Visible = false }
      };
      for (int i = 0; i < cracOnPage.Length; i++) cracOnPage[i].TabIndex = i;
      this.cracPage.Controls.AddRange(cracOnPage);
      this.cracPage.Resize += (sender, e) => layoutCracPage();

      this.referencePage = new TabPage("Reference sensors")
      {
        Name = "referencePage",
        BackColor = DaylightTheme.Surface,
        UseVisualStyleBackColor = false
      };
      Control[] referenceOnPage =
      {
        this.referenceIntro, this.referenceNote, this.combineLabel, this.combineCombo,
        this.referenceLabel, this.referenceList
      };
      for (int i = 0; i < referenceOnPage.Length; i++) referenceOnPage[i].TabIndex = i;
      this.referencePage.Controls.AddRange(referenceOnPage);
      this.referencePage.Resize += (sender, e) => layoutReferencePage();

      this.tabs = new FlatTabControl { Name = "tabs", Dock = DockStyle.Fill };
      this.tabs.TabPages.Add(this.cracPage);
      this.tabs.TabPages.Add(this.referencePage);
      this.tabs.SelectedIndexChanged += tabs_SelectedIndexChanged;

      this.body = new Panel
      {
        Name = "body", Dock = DockStyle.Fill,
        Padding = new System.Windows.Forms.Padding(12, 8, 12, 12),
        BackColor = DaylightTheme.Surface
      };
      this.body.Controls.Add(this.tabs);

      this.footer = new DialogFooter();
      this.closeButton = new Button
      {
        Name = "closeButton", Text = "Close",
        UseVisualStyleBackColor = false, DialogResult = DialogResult.Cancel
      };
      this.footer.Add(this.closeButton);
      this.footer.Arrange(new[] { this.closeButton }, this);

      this.body.TabIndex = 0;
      this.footer.TabIndex = 1;
      this.Controls.Add(this.body);
      this.Controls.Add(this.footer);
      this.ClientSize = new System.Drawing.Size(720, 500);
      this.ResumeLayout(false);
    }

    #endregion
  }
}
