using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.Comm;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using DpiUnits = Welvoro.Comm.Gui.DpiUnits;

namespace Welvoro.CoolSim.Forms.Views;

/// <summary>
/// The Model Tree panel: a floating tool window that lists the model's objects by category.
///
/// A top band carries the filter, and the rest is the outline list. Escape clears the filter
/// first and then closes the panel. Each row's eye toggles the visibility of its objects.
/// The context menu sets Show, Nearly Hide or Hide directly.
/// </summary>
public class ModelTreeStructureView : ViewBase {
	const int EM_SETCUEBANNER = 0x1501;
	const int WM_DPICHANGED = 0x02E0;
	const int OpenCategoryLimit = 25;
	/// <summary>
	/// Static so expanded categories, seen categories and the last bounds outlive one panel and
	/// carry over to the next instance.
	/// </summary>
	static readonly HashSet<string> s_expanded = new HashSet<string>();
	static readonly HashSet<string> s_seen = new HashSet<string>();
	static Rectangle s_bounds;

	[System.Runtime.InteropServices.DllImport("user32.dll", CharSet = System.Runtime.InteropServices.CharSet.Unicode)]
	static extern nint SendMessage(nint hWnd, int msg, nint wParam, string lParam);

	readonly Panel m_top = new Panel();
	readonly TextBox m_filter = new TextBox();
	readonly OutlineList m_list = new OutlineList();
	readonly Label m_footer = new Label();
	readonly System.Windows.Forms.Timer m_poll = new System.Windows.Forms.Timer();
	Dictionary<string, OutlineEntry> m_entries = new Dictionary<string, OutlineEntry>();
	bool m_hasDocument;
	bool m_shown;
	Keys m_keyDown;

	public ModelTreeStructureView(ICommContext context) : base(context) {
		Text = "Model Tree";
		FormBorderStyle = FormBorderStyle.SizableToolWindow;
		ShowInTaskbar = false;
		StartPosition = FormStartPosition.Manual;
		KeyPreview = true;
		MinimizeBox = false;
		MaximizeBox = false;
		MinimumSize = new Size(DpiUnits.Px(this, 220), DpiUnits.Px(this, 240));

		m_filter.Dock = DockStyle.Fill;
		// The cue banner is sent on every handle creation, since a re-created handle loses it.
		m_filter.HandleCreated += (_, _) =>
		{
			// Mono has no user32: the box then simply shows no cue banner.
			try { SendMessage(m_filter.Handle, EM_SETCUEBANNER, 1, "Filter by name or type (Ctrl+F)"); }
			catch (EntryPointNotFoundException) { }
			catch (DllNotFoundException) { }
		};
		m_filter.TextChanged += (_, _) => { m_list.Filter = m_filter.Text; updateEmptyText(); updateFooter(); };
		m_filter.KeyDown += filterKeyDown;

		m_top.Dock = DockStyle.Top;
		m_top.Controls.Add(m_filter);

		m_list.Dock = DockStyle.Fill;
		m_list.Expanded = s_expanded;
		m_list.SelectionChanged += (_, _) => { pushSelection(); updateFooter(); };
		m_list.EyeClicked += listEyeClicked;
		m_list.EntryActivated += (_, e) => fire("OpenEditor", new Dictionary<string, object> { { "Id", e.Row.Entry.Id } });
		m_list.ContextRequested += listContextRequested;
		// The list's keys go on to the application's key triggers as the 3D view's do (a key press
		// with the key held down), so the File, Edit and View keys work while the tree has the keyboard.
		m_list.KeyDown += (_, e) => appKey(KeyStrokeActions.KeyDown, m_keyDown = e.KeyData);
		m_list.KeyPress += (_, _) => appKey(KeyStrokeActions.KeyPressed, m_keyDown);

		// A 1px Hairline rule marks the footer edge.
		m_footer.Dock = DockStyle.Bottom;
		m_footer.AutoSize = false;
		m_footer.TextAlign = ContentAlignment.MiddleLeft;
		m_footer.UseMnemonic = false;
		m_footer.Paint += (_, e) => {
			using var hairline = new Pen(DaylightTheme.Hairline);
			e.Graphics.DrawLine(hairline, 0, 0, m_footer.Width, 0);
		};

		Controls.Add(m_list);
		// Docked controls lay out in reverse order of adding, so the footer and top band are
		// placed before the list fills the rest.
		Controls.Add(m_top);
		Controls.Add(m_footer);

		// While the panel is visible, a slow poll asks for the current selection.
		m_poll.Interval = 300;
		m_poll.Tick += (_, _) => { if (Visible) fire("PollSelection"); };

		// Once the panel has been shown, each activation asks for a fresh outline.
		Activated += (_, _) => { if (m_shown) fire("RefreshModelTree"); };
		// Bounds are kept only from the normal state, so a minimized or maximized rectangle is
		// never reused by place.
		FormClosing += (_, _) => { if (WindowState == FormWindowState.Normal) s_bounds = Bounds; };
		FormClosed += (_, _) => { m_poll.Stop(); m_poll.Dispose(); };
	}

	protected override void OnLoad(EventArgs e) {
		base.OnLoad(e);
		BackColor = DaylightTheme.Surface;
		m_top.BackColor = DaylightTheme.Surface;
		m_footer.BackColor = DaylightTheme.Surface;
		m_footer.ForeColor = DaylightTheme.InkSecondary;
		m_footer.Font = DaylightTheme.Body;
		layoutChrome();
	}

	// The padding and heights are recomputed when the DPI changes (WM_DPICHANGED; Mono's forms
	// have no OnDpiChanged, whose argument type would keep the panel from loading).
	protected override void WndProc(ref Message m) {
		base.WndProc(ref m);
		if (m.Msg == WM_DPICHANGED)
			layoutChrome();
	}

	void layoutChrome() {
		var pad = DpiUnits.Px(this, 8);
		m_top.Padding = new Padding(pad, pad, pad, DpiUnits.Px(this, 6));
		// The band height follows the text box's preferred height plus the padding, so the filter
		// is not clipped at any DPI.
		m_top.Height = m_filter.PreferredHeight + m_top.Padding.Vertical;
		m_footer.Padding = new Padding(pad, 0, pad, 0);
		m_footer.Height = m_footer.Font.Height + DpiUnits.Px(this, 12);
	}

	// The panel intercepts both keys before the focused control sees them.
	// Escape clears the filter first and then closes the panel. Ctrl+F focuses the filter.
	protected override bool ProcessCmdKey(ref Message msg, Keys keyData) {
		if (keyData == Keys.Escape) {
			if (m_filter.TextLength > 0)
				m_filter.Clear();
			else
				Close();
			return true;
		}
		if (keyData == (Keys.Control | Keys.F)) {
			m_filter.Focus();
			m_filter.SelectAll();
			return true;
		}
		return base.ProcessCmdKey(ref msg, keyData);
	}

	void appKey(KeyStrokeActions type, Keys keys) {
		var e = new KeyEventArgs(keys);
		((IViewSpec)Context.CurrentMainApplication.AppSpec).FireKeyStrokeAction(type, new Dictionary<string, object> {
			{ "KeyCode", e.KeyCode }, { "KeyControl", e.Control }, { "KeyAlt", e.Alt }, { "KeyShift", e.Shift } }, true);
	}

	void filterKeyDown(object sender, KeyEventArgs e) {
		// Down and Enter both hand focus off to the list.
		if (e.KeyCode == Keys.Down || e.KeyCode == Keys.Return) {
			m_list.Focus();
			e.Handled = true;
			e.SuppressKeyPress = true;
		}
	}

	public override void HandleCommandEvent(IModel sender, CommandEventArgs args) {
		switch (args.CommandName) {
		case "Outline":
			showOutline(
				(List<OutlineCategory>)args.Data["Categories"],
				(HashSet<string>)args.Data["Selected"],
				(bool)args.Data["HasDocument"]);
			break;
		case "Selection":
			if (m_list.Selection.Sync(m_list.AllEntries(), (HashSet<string>)args.Data["Selected"])) {
				m_list.Invalidate();
				reveal();
				updateFooter();
			}
			break;
		case "Visibility":
			// A rename changes display names, so the categories are set again; other visibility
			// changes only need a repaint.
			if ((bool)args.Data["Renamed"])
				m_list.SetCategories(m_list.Categories); // display names follow a rename
			else
				m_list.Invalidate();
			break;
		}
	}

	void showOutline(List<OutlineCategory> categories, HashSet<string> selected, bool hasDocument) {
		m_hasDocument = hasDocument;
		m_entries = new Dictionary<string, OutlineEntry>();
		foreach (var c in categories) {
			// A category is auto-expanded only the first time its key is seen in this process, and
			// only if it holds at most 25 entries; later outlines leave the user's expand and
			// collapse choices alone.
			if (s_seen.Add(Outline.CategoryKey(c)) && c.Entries.Count <= OpenCategoryLimit)
				s_expanded.Add(Outline.CategoryKey(c));
			foreach (var e in c.Entries)
				m_entries[e.Id] = e;
		}
		m_list.SetCategories(categories);
		// Sync returns true when the selection changed, so an already shown panel scrolls only
		// when the incoming selection differs from the current one.
		bool hydrated = m_list.Selection.Sync(m_list.AllEntries(), selected);
		updateEmptyText();
		updateFooter();
		// The first outline places and shows the panel and starts the poll; the panel stays
		// unshown until an outline arrives.
		if (!m_shown) {
			place();
			base.Show();
			m_shown = true;
			m_poll.Start();
			reveal();
		} else if (hydrated)
			reveal();
	}

	// Reuses the last bounds if there are any. Otherwise the panel sits near the top right
	// of the owner, or of the work area when there is no usable owner. It is always clamped
	// to the work area.
	void place() {
		var main = Owner;
		var workArea = main != null
			? Screen.FromRectangle(main.Bounds).WorkingArea
			: Screen.PrimaryScreen.WorkingArea;
		var size = s_bounds.IsEmpty
			? new Size(DpiUnits.Px(this, 300), DpiUnits.Px(this, 520))
			: s_bounds.Size;
		size = new Size(Math.Min(size.Width, workArea.Width), Math.Min(size.Height, workArea.Height));

		Point at;
		if (!s_bounds.IsEmpty) {
			at = s_bounds.Location;
		} else {
			var anchor = main != null && main.WindowState != FormWindowState.Minimized
				? main.Bounds
				: workArea;
			at = new Point(anchor.Right - size.Width - DpiUnits.Px(this, 24),
				anchor.Top + DpiUnits.Px(this, 270));
			int room = Math.Min(anchor.Bottom, workArea.Bottom) - at.Y - DpiUnits.Px(this, 48);
			// With no saved bounds the height shrinks to fit between the anchor top plus its
			// offset and the lower of the anchor and work area bottoms, less a 48 logical margin,
			// but never below the minimum height. For example, with a work area and anchor bottom
			// at 1000, a top at 0 and 100% scale, at.Y is 270 and room is 682, so a 520 high panel
			// keeps its height.
			size.Height = Math.Max(MinimumSize.Height, Math.Min(size.Height, room));
		}
		// Clamping also pulls saved bounds from a screen that is now gone back into the work area;
		// the size was already capped to the work area, so the clamp cannot push the panel past
		// its left or top edge.
		at.X = Math.Max(workArea.Left, Math.Min(at.X, workArea.Right - size.Width));
		at.Y = Math.Max(workArea.Top, Math.Min(at.Y, workArea.Bottom - size.Height));
		Bounds = new Rectangle(at, size);
	}

	// Scrolls to the first selected row. If no selected row is visible and no filter is set,
	// the first collapsed category that holds a selected object is opened first.
	void reveal() {
		int row = firstSelectedRow();
		// Categories are expanded only without a filter, because filtered rows need not reflect
		// the expanded state.
		if (row < 0 && string.IsNullOrWhiteSpace(m_list.Filter)) {
			foreach (var category in m_list.Rows)
				if (category.Kind == OutlineRowKind.Category && !category.Expanded && anySelected(category.Entries)) {
					m_list.Expand(category.Key);
					row = firstSelectedRow();
					break;
				}
		}
		// Row may still be -1 here when nothing selected is in view.
		m_list.EnsureVisible(row);
	}

	int firstSelectedRow() {
		var rows = m_list.Rows;
		for (int i = 0; i < rows.Count; i++)
			if (m_list.Selection.Contains(rows[i]))
				return i;
		return -1;
	}

	bool anySelected(List<OutlineEntry> entries) {
		foreach (var e in entries)
			if (m_list.Selection.Contains(e))
				return true;
		return false;
	}

	void pushSelection() {
		// Only the ids Selection reports through ViewportIds for the current entries are pushed to
		// the editor.
		fire("SelectItems", new Dictionary<string, object> { { "Ids", m_list.Selection.ViewportIds(m_list.AllEntries()) } });
	}

	void setVisibility(List<string> ids, OutlineVisibility state) {
		if (ids.Count > 0)
			fire("SetVisibility", new Dictionary<string, object> { { "Ids", ids }, { "State", state } });
	}

	void listEyeClicked(object sender, OutlineRowEventArgs e) {
		var row = e.Row;
		if (row.Kind == OutlineRowKind.Category) {
			// A category eye toggles from the combined state of all its entries, so every entry
			// ends in the same state.
			setVisibility(ids(row.Entries), Outline.Toggled(combined(row.Entries)));
		} else {
			// A row outside the selection is toggled on its own.
			// A row inside the selection toggles the whole selection.
			var targetIds = m_list.Selection.Contains(row)
				? new List<string>(m_list.Selection.Ids) : new List<string> { row.Entry.Id };
			setVisibility(targetIds, Outline.Toggled(row.Entry.Visibility));
		}
	}

	void listContextRequested(object sender, OutlineRowEventArgs e) {
		var menu = new ContextMenuStrip();
		if (e.Row.Kind == OutlineRowKind.Category)
			buildCategoryMenu(menu, e.Row);
		else
			buildEntryMenu(menu);
		DaylightMenuRenderer.ApplyToDesignedMenu(menu);
		// Disposal is deferred with BeginInvoke so the menu is not disposed inside its own Closed
		// handler.
		menu.Closed += (_, _) => BeginInvoke(new Action(menu.Dispose));
		menu.Show(m_list, e.Location);
	}

	void buildEntryMenu(ContextMenuStrip menu) {
		var targets = selectedEntries();
		var targetIds = ids(targets);
		var open = new ToolStripMenuItem("Open Editor", null,
			(_, _) => fire("OpenEditor", new Dictionary<string, object> { { "Id", targets[0].Id } }));
		open.Font = DaylightTheme.Strong;
		open.ShortcutKeyDisplayString = "Enter";
		open.Enabled = targets.Count == 1;
		menu.Items.Add(open);
		menu.Items.Add(new ToolStripSeparator());
		addVisibilityItems(menu, targets, targetIds, "");
	}

	void buildCategoryMenu(ContextMenuStrip menu, OutlineRow row) {
		var entries = row.Entries;
		// The selection is built from fresh entry rows, so entries of a collapsed or filtered
		// category can be selected too.
		menu.Items.Add(new ToolStripMenuItem("Select All " + row.Category.Label, null, (_, _) => {
			var rows = new List<OutlineRow>();
			foreach (var entry in entries)
				rows.Add(new OutlineRow {
					Kind = OutlineRowKind.Entry, Category = row.Category, Entry = entry,
				});
			m_list.Selection.SelectAll(rows);
			m_list.Invalidate();
			pushSelection();
			updateFooter();
		}));
		menu.Items.Add(new ToolStripSeparator());
		addVisibilityItems(menu, entries, ids(entries), " All");
		menu.Items.Add(new ToolStripSeparator());
		// Expanding and collapsing are disabled while a filter is set.
		menu.Items.Add(new ToolStripMenuItem("Expand All", null, (_, _) => m_list.SetAllExpanded(true)) {
			Enabled = string.IsNullOrWhiteSpace(m_list.Filter)});
		menu.Items.Add(new ToolStripMenuItem("Collapse All", null, (_, _) => m_list.SetAllExpanded(false)) {
			Enabled = string.IsNullOrWhiteSpace(m_list.Filter)});
	}

	// Show / Nearly Hide / Hide. Each item is enabled only while some target is in
	// another state.
	void addVisibilityItems(ContextMenuStrip menu, List<OutlineEntry> targets,
		List<string> targetIds, string suffix) {
		foreach (var (label, state) in new (string, OutlineVisibility)[] {
			("Show", OutlineVisibility.Visible),
			("Nearly Hide", OutlineVisibility.Ghosted),
			("Hide", OutlineVisibility.Hidden),
		}) {
			// The loop value is copied into a local before the lambda captures it.
			var target = state;
			menu.Items.Add(new ToolStripMenuItem(label + suffix, null, (_, _) => setVisibility(targetIds, target)) {
				Enabled = anyNot(targets, target),
			});
		}
	}

	static bool anyNot(List<OutlineEntry> entries, OutlineVisibility state) {
		foreach (var e in entries)
			if (e.Visibility != state)
				return true;
		return false;
	}

	/// <summary>
	/// Selected ids with no entry in the current outline are dropped.
	/// </summary>
	List<OutlineEntry> selectedEntries() {
		var list = new List<OutlineEntry>();
		foreach (var id in m_list.Selection.Ids)
			if (m_entries.TryGetValue(id, out var entry))
				list.Add(entry);
		return list;
	}

	static List<string> ids(List<OutlineEntry> entries) {
		var result = new List<string>(entries.Count);
		foreach (var e in entries)
			result.Add(e.Id);
		return result;
	}

	static OutlineVisibility combined(List<OutlineEntry> entries) {
		var states = new List<OutlineVisibility>(entries.Count);
		foreach (var e in entries)
			states.Add(e.Visibility);
		return Outline.Combine(states);
	}

	void updateEmptyText() {
		m_list.EmptyText = !m_hasDocument
			? "No model is open"
			: !string.IsNullOrWhiteSpace(m_filter.Text)
				? "No objects match “" + m_filter.Text.Trim() + "”"
				: "No objects in this model yet";
		m_list.Invalidate();
	}

	void updateFooter() {
		int total = 0, selected = 0;
		foreach (var e in m_entries.Values) {
			// Group entries are left out of both the total and the selected count.
			if (e.IsGroup)
				continue;
			total += 1;
			if (m_list.Selection.Contains(e))
				selected += 1;
		}
		string text;
		if (!string.IsNullOrWhiteSpace(m_list.Filter)) {
			// Matches are counted once each, because one object can appear under more than
			// one category.
			var matching = new HashSet<string>();
			foreach (var row in m_list.Rows)
				if (row.Kind == OutlineRowKind.Category)
					foreach (var entry in row.Entries)
						if (!entry.IsGroup)
							matching.Add(entry.Id);
			text = matching.Count + " of " + count(total, "object") + " match";
		} else
			text = count(total, "object");
		if (selected > 0)
			text += "  ·  " + selected + " selected";
		m_footer.Text = text;
	}

	/// <summary>
	/// For example, count(1, "object") gives "1 object" and count(0, "object") gives "0 objects".
	/// </summary>
	static string count(int n, string noun) => n + " " + noun + (n == 1 ? "" : "s");

	void fire(string command, Dictionary<string, object>? data = null) =>
		FireViewPropertyChanged(this, CreateCommandEventArgs(command, data ?? new Dictionary<string, object>()));
}
