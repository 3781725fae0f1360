/*
 * Shows a pre-simulation report as a two-column list in a resizable dialog. A "PopulateReport"
 * command carries a dictionary whose "Data" entry is a list of report properties. populateData
 * turns each property into rows: plain key/value rows, bold header rows, red warning rows and
 * underlined link rows. Underlining alone marks a link row, and isLink relies on it for the hand
 * cursor, for which rows may stay selected and for the "EditComponent" command sent on click.
 * Export only sends the chosen path as an "ExportFile" command. layoutContent re-fits all controls
 * from DPI-scaled logical constants on load, after population and on every resize.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Forms.Models;
using DpiUnits = Welvoro.Comm.Gui.DpiUnits;

namespace Welvoro.CoolSim.Forms.Views
{
	public class PreSimulationReportView : ViewBase
    {
        #region Layout constants (logical pixels)

        private const int Edge = 24;           // content margin
        private const int ContentWidth = 880;  // default content width at 100% scale
        private const int ListHeight = 470;    // default list height at 100% scale
        /// <summary>
        /// Fallback key-column width for an empty list; in InitializeComponent the value column
        /// starts at ContentWidth minus this, 880 - 346 = 534.
        /// </summary>
        private const int KeyColumnWidth = 346;

        #endregion

        private IContainer components;

        private Label heading;
        private Label intro;
        private Panel listFrame;
        internal ListView reportListView;
        internal ColumnHeader objName;
        internal ColumnHeader obType;
        private DialogFooter footer;
        private Button exportButton;
        internal Button closeBttn;
        private readonly PreSimulationReportConstant m_reportConstant = new PreSimulationReportConstant();

        public PreSimulationReportView(ICommContext context)
            : base(context)
        {
            InitializeComponent();
        }

        /// <summary>
        /// Any command name other than "PopulateReport" is ignored. Exceptions from populateReport
        /// are swallowed, so the dialog still opens with whatever rows were added before the
        /// failure. ShowDialog is called only when the form is not yet visible, so a repeat command
        /// refreshes an open report instead of showing it again.
        /// </summary>
        public override void HandleCommandEvent(Controllers.IModel sender, Welvoro.Comm.Commands.CommandEventArgs args)
        {
            if (args.CommandName == "PopulateReport")
            {
                try
                {
                    populateReport(args.Data);
                }
                catch (Exception)
                {
                }

                if (!Visible) ShowDialog();
            }
        }

        /// <summary>
        /// Returns "" when the application has no preferred unit for the quantity; the DoubleComm
        /// case in getObjectString treats that as the signal to fall back to the raw display value.
        /// </summary>
        private string getDisplayValueWithUnit(double invalue, string inquantity)
        {
            var displayUnit =
                Context.CurrentMainApplication.GetPreferredUnitsForQuantity(inquantity, Context);

            if (displayUnit == "") return "";

            return Context.CurrentMainApplication.GetDisplayStringForUnits(float.Parse(invalue.ToString()), inquantity,
                displayUnit, Context);
        }

        /// <summary>
        /// Both guard failures throw, and HandleCommandEvent catches them. Without a window handle
        /// the layout is skipped here, because the Load handler runs it.
        /// </summary>
        private void populateReport(Dictionary<string,object> data)
        {
            if (!data.ContainsKey("Data")) throw new Exception("No Data found!!");

            var properties = data["Data"] as List<PreSimulationReportProperty>;
            if (properties == null) throw new Exception("Properties or Warnings found to be null!!");

            populateData(properties);

            if (IsHandleCreated) layoutContent();
        }

        /// <summary>
        /// Clears old rows and starts with a blank spacer row. An unknown entry type throws partway
        /// through, so rows added before it remain in the list.
        /// </summary>
        private void populateData(List<PreSimulationReportProperty> data)
        {
            reportListView.Items.Clear();
            insertEmptyRow();

            foreach (var entry in data)
                switch (entry.Type)
                {
                    case PreSimulationReportProperty.ValueType.SPECIFICATION:
                    case PreSimulationReportProperty.ValueType.AIR_FLOW_ASSESMENT:
                    case PreSimulationReportProperty.ValueType.THERMAL_ASSESMENT:
                        insertListItem(entry.Key, getObjectString(entry.Value));
                        break;
                    case PreSimulationReportProperty.ValueType.HEADER:
                        inserHeaderItem(entry.Value);
                        break;
                    case PreSimulationReportProperty.ValueType.WARNING:
                        insertListItem("WARNING", getObjectString(entry.Value), true);
                        break;
                    case PreSimulationReportProperty.ValueType.VIEW_IN_DETAIL:
                        insertHyperLinkItem(entry.Value);
                        break;
                    default:
                        throw new ArgumentOutOfRangeException();
                }
        }

        /// <summary>
        /// Header rows are bold white on sandy brown. The empty sub-item keeps every row at two
        /// cells. Any value that is not a StringComm throws.
        /// </summary>
        private void inserHeaderItem(ICommBase value)
        {
            var comm = value as StringComm;
            if (comm != null)
            {
                var item = new ListViewItem();
                item.Font = new Font(FontFamily.GenericSansSerif, 8.25f, FontStyle.Bold);
                item.ForeColor = Color.White;
                item.BackColor = Color.SandyBrown;
                item.Text = comm.Value;
                item.SubItems.Add("");
                reportListView.Items.Add(item);
            }
            else throw new Exception();
        }

        /// <summary>
        /// Shows the StringComm's Name, not its Value; that text is later sent as the
        /// "EditComponent" payload. The font style must be exactly Underline for isLink to treat
        /// the row as a link.
        /// </summary>
        private void insertHyperLinkItem(ICommBase value)
        {
            var comm = value as StringComm;
            if (comm != null)
            {
                var item = new ListViewItem();
                item.Font = new Font(FontFamily.GenericSansSerif, 8.25f, FontStyle.Underline);
                item.ForeColor = Color.Blue;
                item.Text = comm.Name;
                item.SubItems.Add("");
                reportListView.Items.Add(item);
            }
            else throw new Exception();
        }

        /// <summary>
        /// A warning is split on '\n' into red rows, and only the first row carries the key. For
        /// example, "low flow\ncheck fans" gives "WARNING | low flow" then " | check fans". Here
        /// isFirst becomes true once that first row has been written.
        /// </summary>
        private void insertListItem(string key, string value, bool warning = false)
        {
            if (warning)
            {
                var parts = value.Split('\n');

                var isFirst = false;

                foreach (var part in parts)
                {
                    var item = new ListViewItem();
                    item.ForeColor = Color.Red;

                    if (!isFirst)
                    {
                        item.Text = key;
                        isFirst = true;
                    }

                    item.SubItems.Add(part);
                    reportListView.Items.Add(item);
                }
            }
            else
            {
                var item = new ListViewItem();
                item.Text = key;
                item.SubItems.Add(value);
                reportListView.Items.Add(item);
            }
        }

        /// <summary>
        /// Dispatches on the Type string, so each cast assumes Type matches the concrete class; any
        /// other type keeps its ToString text. Triplets join three unit strings as "a X b X c" and
        /// strip square brackets. Unlike doubles, a triplet part with no preferred unit stays
        /// empty.
        /// </summary>
        private string getObjectString(ICommBase commObject)
        {
            var value = commObject.ToString();

            switch (commObject.Type)
            {
                case "TripletComm":
                    var tripletComm = (TripletComm)commObject;
                    value = getDisplayValueWithUnit(tripletComm.X.Value, tripletComm.X.Quantity) + " X " +
                            getDisplayValueWithUnit(tripletComm.Y.Value, tripletComm.Y.Quantity) + " X " +
                            getDisplayValueWithUnit(tripletComm.Z.Value, tripletComm.Z.Quantity);
                    value = value.Replace("[", "");
                    value = value.Replace("]", "");
                    break;
                case "DoubleComm":
                    var doubleComm = (DoubleComm)commObject;
                    value = getDisplayValueWithUnit(doubleComm.Value, doubleComm.Quantity);
                    if (value == "") value = doubleComm.DisplayValue;
                    break;
                case "IntegerComm":
                    value = ((IntegerComm)commObject).Value.ToString();
                    break;
                case "StringComm":
                    value = ((StringComm)commObject).Value;
                    break;
            }

            return value;
        }

        /// <summary>
        /// Used as the first row of every populated report.
        /// </summary>
        private void insertEmptyRow()
        {
            var item = new ListViewItem();
            item.Text = "";
            item.SubItems.Add("");
            reportListView.Items.Add(item);
        }

        /// <summary>
        /// Nothing is sent when the dialog is cancelled.
        /// </summary>
        private void exportButton_Click(object sender, EventArgs e)
        {
            var dialog = new SaveFileDialog
            {
                Title = "Export Pre-Simulation Report",
                Filter = "Web page (*.html)|*.html",
                DefaultExt = "html",
                FileName = "Pre-Simulation Report"
            };

            using (dialog)
            {
                if (dialog.ShowDialog(this) == DialogResult.OK)
                {
                    var commandData = new Dictionary<string, object> {{"FileName", dialog.FileName}};
                    FireViewPropertyChanged(this, CreateCommandEventArgs("ExportFile", commandData));
                }
            }
        }

        private void closeCutton_Click(object sender, EventArgs e)
        {
            Close();
        }

        // A row is a "link" row when its object name is rendered underlined; those are the
        // only rows with a click target.
        private static bool isLink(ListViewItem item)
        {
            // Exact equality means a font with Underline plus another style does not count; a null
            // item from GetItemAt is never a link.
            return item != null && item.Font.Style == FontStyle.Underline;
        }

        /// <summary>
        /// Reads the selection rather than hit-testing. Because ItemSelectionChanged undoes every
        /// non-link selection, a single selected item here is normally a link row.
        /// </summary>
        private void reportListView_MouseClick(object sender, MouseEventArgs e)
        {
            var selection = reportListView.SelectedItems;

            if (selection.Count == 1)
            {
                var selectedItem = selection[0];

                if (isLink(selectedItem))
                {
                    var commandData = new Dictionary<string, object> {{"EditComponent", selectedItem.Text}};
                    FireViewPropertyChanged(this, CreateCommandEventArgs("EditComponent", commandData));
                }
            }
        }

        /// <summary>
        /// Over empty space GetItemAt returns null, giving the default cursor. The cursor is
        /// assigned only when it changes, not on every mouse move.
        /// </summary>
        private void reportListView_MouseMove(object sender, MouseEventArgs e)
        {
            var hot = isLink(reportListView.GetItemAt(e.X, e.Y));

            var desired = hot ? Cursors.Hand : Cursors.Default;

            if (reportListView.Cursor != desired) reportListView.Cursor = desired;
        }

        #region Logical-unit helpers

        // Converts 96-DPI logical units to device pixels for the form's current DPI.
        private int px(int logical)
        {
            return DpiUnits.Px(this, logical);
        }

        // Re-fit the heading, intro, list and its columns to the current client size
        private void layoutContent()
        {
            // Skips resize events that arrive before the footer exists, and skips a minimized
            // window.
            if (footer == null || WindowState == FormWindowState.Minimized) return;

            var edge = px(Edge);
            // At 100% scale the default 928-pixel-wide client gives edge 24 and content width 928
            // - 48 = 880, with a floor of 200 logical pixels.
            var contentWidth = Math.Max(px(200), ClientSize.Width - 2 * edge);

            SuspendLayout();

            var top = edge;
            heading.SetBounds(edge, top, contentWidth, heading.PreferredHeight);
            top = heading.Bottom + px(4);

            // Wrap the intro copy against the actual width so a wider window never truncates it
            var introHeight = TextRenderer.MeasureText(intro.Text, intro.Font, new Size(contentWidth, int.MaxValue),
                TextFormatFlags.WordBreak | TextFormatFlags.TextBoxControl | TextFormatFlags.NoPrefix).Height;
            intro.SetBounds(edge, top, contentWidth, introHeight);
            top = intro.Bottom + px(16);

            // The list frame fills down to the footer, keeping one edge gap above it, and is never
            // shorter than 120 logical pixels.
            listFrame.SetBounds(edge, top, contentWidth,
                Math.Max(px(120), ClientSize.Height - footer.Height - edge - top));

            // Layout is resumed before reading the list's client width, so the docked list reports
            // its new size.
            ResumeLayout(true);

            // Size the key column from the items themselves and give the remainder to the
            // value column, which absorbs any resize.
            var clientWidth = reportListView.ClientSize.Width;
            // For example, with client width 880 and widest key 300 px, the key column is 316; the
            // 45% cap is 396, so 316 stands and the value column gets 564.
            objName.Width = Math.Max(px(120), Math.Min(keyColumnWidth(), clientWidth * 45 / 100));
            obType.Width = Math.Max(px(80), clientWidth - objName.Width);
        }

        // Widest key as rendered in its own font plus padding; the caller caps it to 45% of the
        // width so a long key still elides rather than starving the value column.
        private int keyColumnWidth()
        {
            // Before any report is loaded the scaled default is used; after population the blank
            // first row keeps the list non-empty.
            if (reportListView.Items.Count == 0) return px(KeyColumnWidth);

            var widest = 0;
            foreach (ListViewItem item in reportListView.Items)
            {
                // Each row is measured in its own font, so bold headers and underlined links are
                // sized as drawn.
                var measured = TextRenderer.MeasureText(item.Text, item.Font).Width;
                widest = Math.Max(widest, measured);
            }

            return widest + px(16);
        }

        #endregion
        #region Windows Form Designer generated code
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds every control in code using 96-DPI logical sizes, which AutoScaleMode.Dpi scales.
        /// Both columns have no header text and the header row is hidden. The initial client area
        /// is 928 × 644 logical pixels. Hooking Load here ensures layoutContent runs once the
        /// window exists.
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();
            SuspendLayout();

            AutoScaleDimensions = new SizeF(96F, 96F);
            AutoScaleMode = AutoScaleMode.Dpi;
            Font = DaylightTheme.Body;
            BackColor = DaylightTheme.Surface;
            Text = "Pre-Simulation Report";
            Name = "PreSimulationReportView";
            FormBorderStyle = FormBorderStyle.Sizable;
            MaximizeBox = true;
            MinimizeBox = false;
            ShowIcon = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;

            heading = new Label
            {
                AutoSize = false,
                Font = DaylightTheme.Title,
                Text = "Data Center Assessment"
            };

            intro = new Label
            {
                AutoSize = false,
                ForeColor = DaylightTheme.InkSecondary,
                Text = "The model's totals, checked before it runs. Click an underlined row to view or edit those objects."
            };

            objName = new ColumnHeader
            {
                Text = "",
                TextAlign = HorizontalAlignment.Right,
                Width = KeyColumnWidth
            };

            obType = new ColumnHeader
            {
                Text = "",
                Width = ContentWidth - KeyColumnWidth
            };

            // The frame supplies the 1px DaylightTheme view-border via its padding gutter.
            reportListView = new ListView
            {
                Name = "reportListView",
                BackColor = SystemColors.InactiveBorder,
                BorderStyle = BorderStyle.None,
                Dock = DockStyle.Fill,
                Font = new Font("Microsoft Sans Serif", 9F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0))),
                FullRowSelect = false,
                GridLines = true,
                HeaderStyle = ColumnHeaderStyle.None,
                MultiSelect = false,
                TabIndex = 0,
                UseCompatibleStateImageBehavior = false,
                View = View.Details,
                AccessibleName = "Pre-simulation report"
            };
            reportListView.Columns.AddRange(new ColumnHeader[] { objName, obType });
            reportListView.ItemSelectionChanged += reportListView_ItemSelectionChanged;
            reportListView.MouseClick += reportListView_MouseClick;
            reportListView.MouseMove += reportListView_MouseMove;

            listFrame = new Panel
            {
                BackColor = DaylightTheme.Border,
                Padding = new Padding(1),
                TabIndex = 0
            };
            listFrame.Controls.Add(reportListView);

            footer = new DialogFooter
            {
                TabIndex = 1
            };

            exportButton = new Button
            {
                Name = "exportButton",
                Text = "Export to File…",
                UseVisualStyleBackColor = false
            };
            DialogFooter.StyleButton(exportButton);
            exportButton.Click += exportButton_Click;
            footer.SetLeft(exportButton);

            closeBttn = new Button
            {
                Name = "closeBttn",
                Text = "Close",
                UseVisualStyleBackColor = false
            };
            closeBttn.Click += closeCutton_Click;
            footer.Add(closeBttn);

            footer.Arrange(new[] { closeBttn }, this);

            Controls.AddRange(new Control[] { heading, intro, listFrame, footer });

            ClientSize = new Size(ContentWidth + 2 * 24, ListHeight + 126 + 2 * 24);
            MinimumSize = new Size(560, 420);

            Load += PreSimulationReportView_Load;
            ResumeLayout(false);
        }
        #endregion

        /// <summary>
        /// Layout is done first so the list has its final size before taking focus. Clearing the
        /// first item's selection and focus removes the highlight that focusing the list can leave
        /// on the blank spacer row.
        /// </summary>
        private void PreSimulationReportView_Load(object sender, EventArgs e)
        {
            layoutContent();
            reportListView.Focus();
            ActiveControl = reportListView;

            // Deselect the first item programmatically after loading
            if (reportListView.Items.Count > 0)
            {
                reportListView.Items[0].Selected = false;
                reportListView.Items[0].Focused = false;
            }
        }

        // Only link rows may stay selected; any other selection is undone at once.
        private void reportListView_ItemSelectionChanged(object sender, ListViewItemSelectionChangedEventArgs e)
        {
            // Undoing the selection raises this event again with IsSelected false, and this
            // condition ignores that second event.
            if (!isLink(e.Item) && e.IsSelected)
            {
                // Immediately deselect
                e.Item.Selected = false;
                e.Item.Focused = false;
            }
        }

        /// <summary>
        /// Every size change, including DPI-driven ones, re-runs the full layout.
        /// </summary>
        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            layoutContent();
        }
    }
}
