using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.Comm.Commands;
using D = Welvoro.Comm.Gui.UtilityControls.DaylightTheme;
using DpiUnits = Welvoro.Comm.Gui.DpiUnits;

namespace Welvoro.CoolSim.Forms.Views
{

	/// <summary>
	/// The modal "Add to Library" dialog.
	/// 
	/// <para>Asks where a placed object should be filed in the reusable library: the library, the
	/// catalog, the model name the Library panel lists it by, and the maker. Every edit is checked
	/// with the controller, and the dialog says when that entry is already there (Replace).</para>
	/// 
	/// <para><em>Library</em> shows only when there is more than one to choose from; <em>Catalog</em>
	/// is enabled only when the object could go in more than one.</para>
	/// </summary>
	public class AddToLibraryView : ViewBase
	{
		#region Layout constants — logical pixels, scaled by the current DPI at run time

		/// <summary>Margin between the dialog's edge and its content.</summary>
		private const int Edge = 24;
		/// <summary>Width of the content column.</summary>
		private const int ContentWidth = 372;
		/// <summary>Gap between the dialog's sections (title, fields, banner).</summary>
		private const int SectionGap = 16;
		/// <summary>Gap between one field and the next.</summary>
		private const int FieldGap = 12;
		/// <summary>Quiet period after a keystroke before the model/maker pair is checked against the library.</summary>
		private const int CheckDelay = 250;

		#endregion

		#region Members

		private IContainer components;

		private Label titleLabel;
		private Label subtitle;
		private Label libraryLabel;
		private ComboBox libraryCombo;
		private Label catalogLabel;
		private ComboBox catalogCombo;
		private Label modelLabel;
		private TextBox modelBox;
		private Label modelNote;
		private Label makerLabel;
		private TextBox makerBox;
		private Label makerNote;
		private StatusBanner banner;
		private DialogFooter footer;
		private Button addButton;
		private Button cancelButton;
		private Button removeButton;
		private Timer checkTimer;

		/// <summary>Whether the controller last reported the pair already filed — drives Add's label and the wording.</summary>
		private bool m_exists;
		/// <summary>Held while the controller's answers are being written so the resulting change events do not come back.</summary>
		private bool m_loading;
		/// <summary>Tallest the banner has been this visit, so its height does not change while the message changes.</summary>
		private int m_bannerHeight;

		#endregion

		/// <summary>Prepares the AddToLibrary dialog</summary>
		/// <param name="context">Context the dialog runs in</param>
		public AddToLibraryView(ICommContext context): base(context)
		{
			InitializeComponent();
		}

		/// <summary>Reacts to a command raised by the controller.</summary>
		/// <remarks>
		/// <para><em>UpdateAndShowDialog</em> opens the dialog for an object, an <em>EntryState</em>
		/// is the controller's answer to a <em>CheckEntry</em>, and <em>ObjectAdded</em> /
		/// <em>ObjectRemoved</em> close it when their <em>Result</em> is true; otherwise the dialog
		/// stays open.</para>
		/// </remarks>
		/// <param name="sender">Controller sending the command</param>
		/// <param name="args">The command details</param>
		public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
		{
			switch (args.CommandName)
			{
				case "UpdateAndShowDialog":
					// The dialog is shown modally from inside this call, so the command handler
					// does not return until the dialog closes.
					updateAndShow(args.Data);
					break;

				case "ReloadData":
					// The catalog list is rebuilt for the newly chosen library, and checkNow asks
					// again because the catalog may have changed.
					setCatalogs(args.Data.TryGetValue("CatalogNames", out object v)
						? v as List<string> : null);
					checkNow();
					break;

				case "EntryState":
					// Anything but a boolean true, including a missing key, counts as not filed.
					m_exists = args.Data.TryGetValue("Exists", out object e)
						&& e is bool x && x;
					render();
					break;

				case "ObjectAdded":
				case "ObjectRemoved":
					// A false or missing Result leaves the dialog open so the user can try again.
					if (args.Data.TryGetValue("Result", out object done)
						&& done is bool ok && ok)
					{
						DialogResult = DialogResult.OK;
						Close();
					}
					break;
			}
		}

		/// <summary>Fills the dialog from the controller's content and shows it, modally.</summary>
		/// <param name="data">ObjectName, LibraryNames, CatalogNames, ModelName, MakerName</param>
		private void updateAndShow(Dictionary<string, object> data)
		{
			// Without a library list the dialog is not filled or shown at all.
			if (!(data.TryGetValue("LibraryNames", out object libs)
				&& libs is List<string> libraryNames))
				return;

			// Suppresses field_TextChanged and the combo handlers while the controller's values
			// are written, so filling the fields neither starts the check timer nor raises
			// LibraryChanged back to the controller. checkNow afterwards runs one check for the
			// finished state.
			m_loading = true;

			titleLabel.Text = data.TryGetValue("ObjectName", out object name) ? name as string : String.Empty;

			libraryCombo.Items.Clear();
			foreach (string file in libraryNames)
				libraryCombo.Items.Add(new Choice { Value = file, Text = LibraryList.FriendlyLibrary(file) });
			libraryCombo.SelectedIndex = libraryCombo.Items.Count > 0 ? 0 : -1;
			// With a single library the choice is hidden; render then asks Place for the shorter
			// wording that leaves the library out.
			libraryLabel.Visible = libraryCombo.Visible = libraryCombo.Items.Count > 1;

			setCatalogs(data.TryGetValue("CatalogNames", out object cat) ? cat as List<string> : null);

			modelBox.Text = data.TryGetValue("ModelName", out object m) ? m as string : String.Empty;
			makerBox.Text = data.TryGetValue("MakerName", out object k) ? k as string : String.Empty;

			m_loading = false;
			checkNow();
			modelBox.SelectAll();
			ActiveControl = modelBox;
			ShowDialog();
		}

		/// <summary>Fills the Catalog choice for the object being filed, disabling it when there is nothing to choose.</summary>
		/// <param name="catalogs">Catalogs the object could go in</param>
		private void setCatalogs(List<string> catalogs)
		{
			// Saves and restores the flag rather than clearing it, because updateAndShow calls
			// this with m_loading already held; clearing it here would let the model and maker
			// writes that follow start the timer.
			bool loading = m_loading;
			m_loading = true;

			catalogCombo.Items.Clear();
			foreach (string file in catalogs ?? new List<string>())
				catalogCombo.Items.Add(new Choice { Value = file, Text = LibraryList.FriendlyCatalog(file) });
			catalogCombo.SelectedIndex = catalogCombo.Items.Count > 0 ? 0 : -1;
			// The combo is disabled when there are zero or one catalogs. With none, catalog is
			// null, so valid is false and the banner warns.
			catalogCombo.Enabled = catalogCombo.Items.Count > 1;

			m_loading = loading;
		}

		private string library => (libraryCombo.SelectedItem as Choice)?.Value;
		private string catalog => (catalogCombo.SelectedItem as Choice)?.Value;

		/// <summary>The model name as the library stores it.</summary>
		private string modelName => modelBox.Text.Trim();

		/// <summary>The maker as the library stores it.</summary>
		private string makerName => makerBox.Text.Trim();

		/// <summary>Whether the pair could be filed at all — a catalog, and no problem with the model name or maker.</summary>
		private bool valid =>
			   catalog != null
			&& LibraryEntry.Problem(modelBox.Text, "model name") == null
			&& LibraryEntry.Problem(makerBox.Text, "maker") == null;

		/// <summary>The dialog as a <em>CheckEntry</em> / <em>AddObject</em> payload.</summary>
		private Dictionary<string, object> entry()
		{
			return new Dictionary<string, object>
			{
				["Library"]   = library,
				["Catalog"]   = catalog,
				["ModelName"] = modelName,
				["MakerName"] = makerName
			};
		}

		/// <summary>Asks the controller about the pair now, without waiting for the timer.</summary>
		private void checkNow()
		{
			// Stopping first means a pending tick cannot send a second CheckEntry for the same
			// state, whether this was called directly or from the tick.
			checkTimer.Stop();
			if (m_loading)
				return;

			// An invalid pair is never sent to the controller; it cannot be filed, so Replace and
			// Remove are hidden until the fields are fixed.
			if (!valid)
			{
				m_exists = false;
				render();
				return;
			}

			FireViewPropertyChanged(this, CreateCommandEventArgs("CheckEntry", entry()));
		}

		private void field_TextChanged(object sender, EventArgs e)
		{
			if (m_loading)
				return;
			// Typing drops the previous answer at once, so Replace and Remove never stay up for a
			// pair that has not been checked yet. The answer returns as an EntryState after the
			// timer's quiet period.
			m_exists = false;
			render();
			// Stop then Start restarts the quiet period on each keystroke, so only a pause of
			// CheckDelay ms sends a CheckEntry.
			checkTimer.Stop();
			checkTimer.Start();
		}

		/// <summary>Sets the banner, the buttons and the Remove control from the current validity and entry state.</summary>
		private void render()
		{
			// With no catalog there is no place to describe, so place stays empty; the branches
			// that use it require a catalog.
			string what = catalog == null ? "part" : LibraryList.Noun(catalog, 1);
			string place = catalog == null ? String.Empty
				: LibraryEntry.Place(library, catalog, libraryCombo.Items.Count <= 1);

			subtitle.Text = "Save this " + what + " so you can place it in other models.";

			// Problem gets the raw text, while the payload sends the trimmed text.
			markField(modelBox, modelNote, LibraryEntry.Problem(modelBox.Text, "model name"),
				"How it's listed in the Library panel.");
			markField(makerBox, makerNote, LibraryEntry.Problem(makerBox.Text, "maker"),
				"Who makes it, or your company's name for your own designs.");

			if (catalog == null)
				banner.Set(MessageIcon.Warning, false,
					"No catalog takes this object",
					"The library has nowhere to file this kind of object.");
			else if (!valid)
				banner.Set(MessageIcon.Info, false,
					"Name it to add it",
					"A library entry needs a model name and a maker.");
			else if (m_exists)
				banner.Set(MessageIcon.Warning, false,
					"Replaces “" + modelName + "” in " + place,
					"The library already has a " + what + " with this model name and maker. "
					+ "Models that use it keep their copy.");
			else
				banner.Set(MessageIcon.Info, false,
					"Adds a new " + what + " to " + place,
					"It shows up in the Library panel, ready to place in any model.");

			addButton.Text = m_exists ? "Replace" : "Add";
			addButton.Enabled = valid;
			D.SetPrimary(addButton, valid);
			// Enter submits only while the pair is valid; otherwise it does nothing.
			AcceptButton = valid ? addButton : null;

			removeButton.Visible = m_exists;

			layoutContent();
		}

		/// <summary>Colours one text field and its note for the pair's validity.</summary>
		private static void markField(TextBox box, Label note, string problem, string hint)
		{
			if (problem == null)
			{
				box.BackColor = D.Surface;
				note.ForeColor = D.InkMuted;
				note.Text = hint;
			}
			else
			{
				box.BackColor = D.InvalidTint;
				note.ForeColor = D.Danger;
				note.Text = problem;
			}
		}

		#region Layout

		/// <summary>A logical pixel scaled to this monitor's DPI.</summary>
		private int px(int logical)
		{
			return DpiUnits.Px(this, logical);
		}

		/// <summary>Places every control, sizes the banner so its height never shrinks, and grows the dialog to fit.</summary>
		private void layoutContent()
		{
			int pad  = px(Edge);
			int wide = px(ContentWidth);

			SuspendLayout();

			int y = pad;
			titleLabel.SetBounds(pad, y, wide, titleLabel.PreferredHeight);
			y = titleLabel.Bottom + px(2);
			subtitle.SetBounds(pad, y, wide, subtitle.PreferredHeight);
			y = subtitle.Bottom + px(SectionGap);

			if (libraryCombo.Items.Count > 1)
				y = field(libraryLabel, libraryCombo, null, y, wide) + px(FieldGap);
			y = field(catalogLabel, catalogCombo, null, y, wide) + px(FieldGap);
			y = field(modelLabel, modelBox, modelNote, y, wide) + px(FieldGap);
			y = field(makerLabel, makerBox, makerNote, y, wide) + px(SectionGap);

			// The banner keeps the tallest height it has needed, at least a heading and two body lines.
			int idle = px(FieldGap) * 2 + D.Strong.Height + px(2) + 2 * D.Body.Height;
			// The height only ever grows while this instance lives, so a shorter message leaves
			// blank space instead of moving the footer. The floor is two field gaps, a Strong
			// heading, 2 px and two Body lines; at 96 DPI with FieldGap 12 that is 24 + 2 plus the
			// font heights.
			m_bannerHeight = Math.Max(m_bannerHeight, Math.Max(idle, banner.PreferredHeight(wide)));
			banner.SetBounds(pad, y, wide, m_bannerHeight);
			y = banner.Bottom + pad;

			// Only assigning ClientSize when it changes avoids resizing the form on every render.
			Size size = new Size(wide + 2 * pad, y + footer.Height);
			if (ClientSize != size)
				ClientSize = size;

			ResumeLayout();
		}

		/// <summary>Lays one field — label above its input, hint or notice under it — returning the y below it.</summary>
		private int field(Label label, Control input, Label note, int y, int width)
		{
			int pad = px(Edge);
			label.SetBounds(pad, y, width, label.PreferredHeight);
			y = label.Bottom + px(4);
			input.SetBounds(pad, y, width, input.Height);
			y = input.Bottom;
			if (note != null)
			{
				note.SetBounds(pad, y + px(2), width, note.PreferredHeight);
				y = note.Bottom;
			}
			return y;
		}
		#endregion

		#region Buttons

		private void addButton_Click(object sender, EventArgs e)
		{
			// Sends a final check so a pending timer is cancelled, then re-tests validity. The
			// AddObject payload is built from the same fields, so Add and Replace both go out as
			// AddObject.
			checkNow();
			if (!valid)
				return;
			FireViewPropertyChanged(this, CreateCommandEventArgs("AddObject", entry()));
		}

		private void removeButton_Click(object sender, EventArgs e)
		{
			// Button2 makes No the default, so pressing Enter does not remove the entry.
			string place = LibraryEntry.Place(library, catalog, !libraryCombo.Visible);
			if (DaylightMessageBox.Show(
				"Remove “" + modelName + "” from " + place + "?\n"
				+ "Models that use it keep their copy; the Library panel stops offering it.",
				"Remove from Library",
				MessageBoxButtons.YesNo, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button2) != DialogResult.Yes)
				return;
			FireViewPropertyChanged(this, CreateCommandEventArgs("RemoveObject", entry()));
		}

		private void libraryCombo_SelectedIndexChanged(object sender, EventArgs e)
		{
			// The library is reported only on a user change; the controller replies with
			// ReloadData.
			if (m_loading || library == null)
				return;
			FireViewPropertyChanged(this, CreateCommandEventArgs("LibraryChanged",
				new Dictionary<string, object> { ["SelectedLibraryName"] = library }));
		}

		private void catalogCombo_SelectedIndexChanged(object sender, EventArgs e)
		{
			checkNow();
		}
		#endregion

		#region Designer

		/// <summary>Clean up any resources being used.</summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
				components.Dispose();
			base.Dispose(disposing);
		}

		private static Label fieldLabel(string text)
		{
			return new Label
			{
				Text = text,
				AutoSize = false,
				Font = D.Strong,
				UseMnemonic = true
			};
		}

		private static Label noteLabel(string name)
		{
			return new Label
			{
				Name = name,
				AutoSize = false,
				AutoEllipsis = true,
				ForeColor = D.InkMuted,
				UseMnemonic = false
			};
		}

		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();

			SuspendLayout();

			// ---- dialog chrome -----------------------------------------------
			AutoScaleDimensions = new SizeF(96F, 96F);
			AutoScaleMode       = AutoScaleMode.Dpi;
			Font                = D.Body;
			BackColor           = D.Surface;
			Text                = "Add to Library";
			Name                = "AddToLibraryView";
			FormBorderStyle     = FormBorderStyle.FixedDialog;
			MaximizeBox = MinimizeBox = false;
			ShowIcon = ShowInTaskbar = false;
			StartPosition       = FormStartPosition.CenterParent;

			checkTimer          = new Timer(components) { Interval = CheckDelay };
			checkTimer.Tick += (a, b) => checkNow();

			// ---- labels ------------------------------------------------------
			titleLabel = new Label
			{
				Name = "titleLabel",
				AutoSize = false,
				AutoEllipsis = true,
				Font = D.Title,
				UseMnemonic = false
			};
			subtitle = new Label
			{
				Name = "subtitle",
				AutoSize = false,
				AutoEllipsis = true,
				ForeColor = D.InkSecondary,
				UseMnemonic = false
			};
			libraryLabel = fieldLabel("&Library");
			catalogLabel = fieldLabel("&Catalog");
			modelLabel   = fieldLabel("&Model name");
			makerLabel   = fieldLabel("Ma&ker");

			// ---- fields ------------------------------------------------------
			libraryCombo = new ComboBox { Name = "libraryCombo", DropDownStyle = ComboBoxStyle.DropDownList };
			libraryCombo.SelectedIndexChanged += libraryCombo_SelectedIndexChanged;

			catalogCombo = new ComboBox { Name = "catalogCombo", DropDownStyle = ComboBoxStyle.DropDownList };
			catalogCombo.SelectedIndexChanged += catalogCombo_SelectedIndexChanged;

			modelBox = new TextBox { Name = "modelBox", MaxLength = 255 };
			modelBox.TextChanged += field_TextChanged;
			makerBox = new TextBox { Name = "makerBox", MaxLength = 255 };
			makerBox.TextChanged += field_TextChanged;

			modelNote = noteLabel("modelNote");
			makerNote = noteLabel("makerNote");

			// ---- the rest ----------------------------------------------------
			banner = new StatusBanner { Name = "banner" };

			footer = new DialogFooter();
			removeButton = new Button
			{
				Name = "removeButton",
				Text = "Remove from Library…",
				UseVisualStyleBackColor = false,
				Visible = false
			};
			DialogFooter.StyleButton(removeButton);
			removeButton.Click += removeButton_Click;
			footer.SetLeft(removeButton);

			addButton = new Button { Name = "addButton", Text = "Add", UseVisualStyleBackColor = false };
			addButton.Click += addButton_Click;

			cancelButton = new Button
			{
				Name = "cancelButton",
				Text = "Cancel",
				UseVisualStyleBackColor = false,
				DialogResult = DialogResult.Cancel
			};

			footer.Add(addButton);
			footer.Add(cancelButton);
			footer.Arrange(new[] { addButton, cancelButton }, this);

			// Tab walks the dialog top-to-bottom, with the footer last.
			Control[] stops = { titleLabel, subtitle, libraryLabel, libraryCombo, catalogLabel, catalogCombo,
				modelLabel, modelBox, modelNote, makerLabel, makerBox, makerNote, banner };
			for (int i = 0; i < stops.Length; i++)
				stops[i].TabIndex = i;
			footer.TabIndex = stops.Length;

			Controls.AddRange(stops);
			Controls.Add(footer);

			ClientSize = new Size(420, 420);

			ResumeLayout(false);
		}

		/// <summary>One entry for the dialog's combos — the value it is filed by and its friendly name.</summary>
		private sealed class Choice
		{
			public string Value;
			public string Text;
			/// <summary>
			/// The combos show Text while the payload carries Value.
			/// </summary>
			public override string ToString() { return Text; }
		}
		#endregion

	}

}
